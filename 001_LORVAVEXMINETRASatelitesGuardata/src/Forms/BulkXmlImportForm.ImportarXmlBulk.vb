' Imports comprobante XML files of version 3.3 or 3.2 from a directory tree into the Guardata
' books, in batches of up to 100 files, and saves a bitácora entry for each file. ImportarXMLBULK
' keeps the files whose creation time is in the form's date range and reads each file's UUID. It
' checks those UUIDs against what GetListaUUIDG returns and against UUIDs already imported in this
' run. It then builds rows for every book through one CLS_gMaestraDAL per batch. Payment
' complements and payroll receipts with several Nomina datasets become extra rows with suffixed
' UUIDs. Each batch is written by InsertBooksG, and an error returned there stops the whole run
' with a message box.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA
Imports System.IO

Namespace Forms
Partial Public Class BulkXmlImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


#Region "Metodos"

    ''' <summary>
    ''' Directorio is the root that is searched recursively; a null or empty value makes the method
    ''' do nothing and show no message. MoveXML only decides whether the error and processed paths
    ''' are read from the form's edits. Any exception that escapes the per-file Try ends the whole
    ''' run in the outer Catch with a message box and skips the remaining batches. This includes an
    ''' exception from ImportDocument, from InsertBooksG's result or from schema loading.
    ''' </summary>
    Private Sub ImportarXMLBULK(ByVal Directorio As String, ByVal MoveXML As Boolean)
        ' cEBook holds the full path of the file in the per-file Try. ResultValue holds that
        ' file's UUID as read before any payment suffix is applied, and that unsuffixed value is
        ' what goes into ListaDeUUID.
        Dim cEBook As String = String.Empty
        Dim ResultValue As String = String.Empty
        Dim IsValid As Boolean = False
        Dim ComprobanteOK As Boolean = False
        Dim gComprobanteOK As Boolean = False
        Dim TrasladosOK As Boolean = False
        Dim RetencionesOK As Boolean = False
        Dim CopyComplete As Boolean = False
        ' ImportComplete is the only exit of the outer While loop. It is set only after a batch in
        ' which the processed count matches the number of files that had a UUID.
        Dim ImportComplete As Boolean = False

        Try
            ' One NewBitacora instance serves every file. ImportDocument receives it, and the
            ' Finally block overwrites its fields and saves it. It is recreated only if it has
            ' become Nothing.
            Dim NewBitacora As New CLS_BitacoraInfo
            Dim BitacoraBal As New CLS_BitacoraBAL
            Dim NewgMaestra As New CLS_gMaestraInfo
            Dim VariosBal As New CLS_gMaestraBAL
            Dim gDal As New CLS_gMaestraDAL
            Dim gComprobanteDal As New CLS_gComprobanteDAL
            Dim CompaniaBAL As New CLS_CompaniaBAL
            Dim CompaniaInfo As New CLS_CompaniaInfo
            ' The company info is read once and handed to each file's validator as FacturakInfo,
            ' so every file in the run is checked against the same company data.
            CompaniaInfo = CompaniaBAL.GetCompaniaInfo
            Dim AddendaNumOrden_Info As New CLS_AddendaNumOrden_Info
            Dim ValesDeDespensa_Info As New Complementos.CLS_ValesDeDespensa_Info

            ' ListaDeUUID collects the UUID of each file whose rows were built during this run,
            ' across all batches, and it is never cleared. It catches a second file with the same
            ' UUID in the same run, and its Count decides whether InsertBooksG runs at all.
            Dim ListaDeUUID As New List(Of String)

            ' Schemas are fetched once, before any batch, and every batch registers these same
            ' DataTable objects with its new CLS_gMaestraDAL. The second argument is "1" for a
            ' book's main table and "2" for a table registered under a detail name: DetalleTable
            ' under BookDetailName and ValesDeDespensaDETTable under ValesDeDespensaDET.
            Dim RelationalTable As DataTable = VariosBal.GetTableSchemaG(gDal.BookName, "1")
            Dim EncabezadosTable As DataTable = VariosBal.GetTableSchemaG(gComprobanteDal.BookName, "1")
            Dim DetalleTable As DataTable = VariosBal.GetTableSchemaG(gComprobanteDal.BookName, "2")
            Dim TrasladosTable As DataTable = VariosBal.GetTableSchemaG("gTraslados", "1")
            Dim RetencionesTable As DataTable = VariosBal.GetTableSchemaG("gRetenciones", "1")
            Dim ComplementosPagosPagoTable As DataTable = VariosBal.GetTableSchemaG("ComplementosPagosPago", "1")
            Dim ComplementosPagosDoctoRelacionadoTable As DataTable = VariosBal.GetTableSchemaG("ComplementosPagosDoctoRelacionado", "1")
            Dim ComplementosPagosImpuestosTable As DataTable = VariosBal.GetTableSchemaG("ComplementosPagosImpuestos", "1")
            Dim ComplementosPagosTrasladoTable As DataTable = VariosBal.GetTableSchemaG("ComplementosPagosTraslado", "1")
            Dim ComplementosPagosRetencionTable As DataTable = VariosBal.GetTableSchemaG("ComplementosPagosRetencion", "1")
            Dim gBitacoraTable As DataTable = VariosBal.GetTableSchemaG("gBitacora", "1")
            Dim gRecibosTable As DataTable = VariosBal.GetTableSchemaG("gRecibos", "1")
            Dim gComercioExteriorTable As DataTable = VariosBal.GetTableSchemaG("gComercioExterior", "1")
            Dim gComercioExteriorMercanciaTable As DataTable = VariosBal.GetTableSchemaG("gComercioExteriorMercancia", "1")
            Dim gMercanciaDescripcionEspecificaTable As DataTable = VariosBal.GetTableSchemaG("gMercanciaDescripcionEspecifica", "1")

            Dim AddendaNumOrdenTable As DataTable = Nothing
            If IsMisatix Then
                AddendaNumOrdenTable = VariosBal.GetTableSchemaG("AddendaNumOrden", "1")
            End If
            Dim ValesDeDespensaTable As DataTable = VariosBal.GetTableSchemaG("ValesDeDespensa", "1")
            Dim ValesDeDespensaDETTable As DataTable = VariosBal.GetTableSchemaG("ValesDeDespensa", "2")

            ' ListadoDeUUIDinGuardata is replaced on each batch by GetListaUUIDG and must expose a
            ' UUID column for the Select filter. NewDataTable holds the File and UUID pairs of the
            ' current batch only and is cleared when each batch starts.
            Dim ListadoDeUUIDinGuardata As New DataTable
            Dim NewDataTable As New DataTable
            NewDataTable.Columns.Add("File")
            NewDataTable.Columns.Add("UUID")

            If String.IsNullOrEmpty(Directorio) = False Then
                ' When MoveXML is False, ErrorImportPath is empty, and that empty path is what
                ' ImportDocument receives for every file.
                Dim ErrorImportPath As String = IIf(MoveXML, ImportErrorPathButtonEdit.Text, String.Empty)
                Dim ProcesedImportPath As String = IIf(MoveXML, ImportProcesedPathButtonEdit.Text, String.Empty)

                ' The general configuration is read once per run and passed unchanged to
                ' ImportDocument for each file.
                Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
                Dim GeneralConfig As CLS_GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfig

                ' Files are matched by "*.xml" in all subdirectories and filtered on CreationTime.
                ' With no start value the lower bound is Date.MinValue. The end bound is
                ' exclusive: an end day D admits files created up to just before midnight at the
                ' start of D+1, which covers all of D. With no end value the bound is Date.Now,
                ' read as each file is tested.
                Dim XmlFilesList() As FileInfo = (From x In New IO.DirectoryInfo(Directorio).GetFiles("*.xml", SearchOption.AllDirectories) Where CBool(x.CreationTime >= IIf(FiniTextEdit.EditValue IsNot Nothing, FiniTextEdit.DateTime, Date.MinValue)) AndAlso _
                                                                                                          CBool(x.CreationTime < IIf(FfinTextEdit.EditValue IsNot Nothing, FfinTextEdit.DateTime.AddDays(1), Date.Now))).ToArray


                Dim NewTraslado As New CLS_gTrasladosInfo
                Dim NewRetencion As New CLS_gRetencionesInfo
                ' ArchivosProcesados starts at 1 so the progress text reads "1 de N" for the first
                ' file, and the completion check subtracts 1 to compensate. archivosvalidos counts
                ' files for which GetUUID returned nothing, so 250 files with 10 such files leave
                ' 240 to process.
                Dim ArchivosProcesados As Integer = 1
                ' UUIDs is never reset between batches. The list sent to GetListaUUIDG therefore
                ' grows, and each batch's query carries the UUIDs of that batch and of every
                ' earlier one.
                Dim UUIDs As String = String.Empty
                Dim Ifiles As Integer = 1
                Dim archivosvalidos As Integer = 0


                ' An empty file list ends the method with no message and no bitácora entries.
                If XmlFilesList.Count > 0 Then
                    While ImportComplete = False

                        ' Files are walked in slices of 100 by index. For 250 files Input takes 0,
                        ' 100 and 200, and the last slice runs x from 0 to 49 before it stops.
                        For Input As Integer = 0 To XmlFilesList.Length - 1 Step 100
                            NewDataTable.Clear()

                            For x = 0 To 99
                                ' The test stops the inner loop exactly at the end of the array,
                                ' so the last, shorter slice never indexes past
                                ' XmlFilesList.Length - 1.
                                If Input + x = XmlFilesList.Length Then
                                    Exit For
                                End If

                                Dim BulkValidator As New CLS_IoXMLBAL
                                Dim ActualFile As FileInfo = XmlFilesList(Input + x)

                                ' A file whose UUID comes back empty is counted in archivosvalidos
                                ' and skipped here. It never reaches ImportDocument, gets no
                                ' bitácora entry and is left out of the progress total.
                                Dim ActualUUID As String = BulkValidator.GetUUID(ActualFile.FullName)

                                If String.IsNullOrEmpty(ActualUUID) Then
                                    archivosvalidos += 1
                                    Continue For
                                End If

                                Dim NewRow As DataRow = NewDataTable.NewRow
                                NewRow("File") = ActualFile.FullName
                                NewRow("UUID") = ActualUUID
                                NewDataTable.Rows.Add(NewRow)

                                ' Each UUID is wrapped in single quotes with embedded quotes
                                ' doubled, joined by commas into an SQL IN-style list. For example
                                ' a then b'c gives 'a','b''c'.
                                If String.IsNullOrEmpty(UUIDs) Then
                                    UUIDs = "'" & NewRow("UUID").ToString.Replace("'", "''") & "'"
                                Else
                                    UUIDs = UUIDs & ",'" & NewRow("UUID").ToString.Replace("'", "''") & "'"
                                End If

                            Next

                            ' The lookup runs once per batch, before any file of the batch is
                            ' imported. A UUID inserted by this batch will not be in the result
                            ' until a later batch, which is why ListaDeUUID is also checked.
                            ListadoDeUUIDinGuardata = gDal.GetListaUUIDG(UUIDs)

                            Dim Reporte As String = String.Empty

                            ' A new CLS_gMaestraDAL per batch collects all rows built for that
                            ' batch's files. Nothing is written to the database until InsertBooksG
                            ' is called after the batch's last file.
                            Dim ActualBook As New CLS_gMaestraDAL
                            ActualBook.BooksList = New List(Of CLS_gMaestraDAL.GuardataBooks)
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(RelationalTable, gDal.BookName))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(EncabezadosTable, gComprobanteDal.BookName))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(DetalleTable, gComprobanteDal.BookDetailName))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(TrasladosTable, "gTraslados"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(RetencionesTable, "gRetenciones"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(ComplementosPagosPagoTable, "ComplementosPagosPago"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(ComplementosPagosDoctoRelacionadoTable, "ComplementosPagosDoctoRelacionado"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(ComplementosPagosImpuestosTable, "ComplementosPagosImpuestos"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(ComplementosPagosTrasladoTable, "ComplementosPagosTraslado"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(ComplementosPagosRetencionTable, "ComplementosPagosRetencion"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(gRecibosTable, "gRecibos"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(gBitacoraTable, "gBitacora"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(gComercioExteriorTable, "gComercioExterior"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(gComercioExteriorMercanciaTable, "gComercioExteriorMercancia"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(gMercanciaDescripcionEspecificaTable, "gMercanciaDescripcionEspecifica"))

                            ' AddendaNumOrdenTable is only loaded when IsMisatix is set, so this
                            ' check must stay aligned with the one where the table is fetched.
                            If IsMisatix Then
                                ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(AddendaNumOrdenTable, "AddendaNumOrden"))
                            End If
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(ValesDeDespensaTable, "ValesDeDespensa"))
                            ActualBook.BooksList.Add(ActualBook.AddDTToProcessG(ValesDeDespensaDETTable, "ValesDeDespensaDET"))
                            ' The Id counters restart at 0 for each batch and act as NUM_DOC
                            ' values local to the batch. The payroll code reads rows by position
                            ' as Rows(Id - 1), so the position of a row must equal its id within
                            ' the batch.
                            ActualBook.IdMaestra = 0
                            ActualBook.IdComprobante = 0
                            ActualBook.IdImpuestoTras = 0
                            ActualBook.IdImpuestoRet = 0
                            ActualBook.IdPago = 0
                            ActualBook.IdPagoDocto = 0
                            ActualBook.IdPagoImpuesto = 0
                            ActualBook.IdPagoRet = 0
                            ActualBook.IdPagoTras = 0
                            ActualBook.IdRecibo = 0
                            ActualBook.IdBitacora = 0
                            ActualBook.IdComercioExterior = 0
                            ActualBook.IdComercioExteriorMercancia = 0
                            ActualBook.IdMercanciaDescripcionEspecifica = 0

                            If IsMisatix Then
                                ActualBook.IdAddendanumOrden = 0
                            End If

                            ActualBook.IdValesDeDespensa = 0
                            ActualBook.IdValesDeDespensaDET = 0

                            ' Only files that produced a UUID are in NewDataTable, so this loop
                            ' and ArchivosProcesados cover exactly those files.
                            For Each Archivo As DataRow In NewDataTable.Rows
                                Dim ExecReport As String = String.Empty
                                Dim XMLvalidator As New CLS_IoXMLBAL
                                XMLvalidator.FacturakInfo = CompaniaInfo
                                ' A non-empty ResultMessage from ImportDocument is thrown inside
                                ' the per-file Try, so that file is logged as failed and the
                                ' import goes on with the next one.
                                Dim DTResults As DataRow = ImportDocument(GeneralConfig, Archivo("File"), ErrorImportPath, NewBitacora)


                                Try
                                    ' The progress text shows the file's ordinal against
                                    ' XmlFilesList.Count, which includes files skipped for lacking
                                    ' a UUID. The last number shown can therefore stay below the
                                    ' total.
                                    SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1}", ArchivosProcesados, XmlFilesList.Count))
                                    cEBook = Archivo("File")

                                    ' ImportDocument reports problems through ResultMessage.
                                    ' Rethrowing it sends the file to the Catch, which turns the
                                    ' text into ExecReport and marks the file as failed.
                                    If Not String.IsNullOrEmpty(DTResults("ResultMessage").ToString) Then
                                        Throw New Exception(DTResults("ResultMessage").ToString)
                                    End If

                                    ' The filter matches the UUID exactly against the rows
                                    ' returned for this batch's lookup. The value is placed
                                    ' between single quotes in the DataTable expression.
                                    Dim ResultDT As DataRow() = ListadoDeUUIDinGuardata.Select(String.Format("UUID='{0}'", DTResults("UUID")))

                                    ' A UUID counts as a duplicate if the stored lookup already
                                    ' has it or an earlier file of this run was built with it. A
                                    ' second copy of an invoice in another folder is rejected even
                                    ' before the first copy is inserted.
                                    If ResultDT.Count > 0 OrElse ListaDeUUID.Contains(DTResults("UUID").ToString) Then
                                        DTResults("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", DTResults("Serie"), DTResults("Folio"))
                                        DTResults("IsValid") = 2

                                        ' The Catch replaces ResultMessage with this exception's
                                        ' text. The bitácora therefore records "El comprobante ya
                                        ' existe" and not the serie-folio message set just above.
                                        Throw New Exception("El comprobante ya existe")
                                    End If

                                    ' When IsValid returns False nothing is built and an exception
                                    ' is raised, so the Finally logs the file as failed.
                                    If XMLvalidator.IsValid(cEBook) Then
                                        ' "Procesando.." and later "Creando detalle.." are interim
                                        ' values. The Catch or the Finally replaces them before
                                        ' the bitácora is saved.
                                        DTResults("ResultMessage") = "Procesando.."
                                        ' Both versions are instantiated so the If expressions
                                        ' further down can pass either object. The one that does
                                        ' not match the file's version stays an empty new
                                        ' instance.
                                        Dim NewComprobante3_3 As New Facturak.EntityObjects.cfdv3_3.Comprobante
                                        Dim NewComprobante32 As New Facturak.EntityObjects.cfdv3_2.Comprobante
                                        Dim XMLio1 As New CLS_IoXMLBAL
                                        ' The file's text is put into the NewgMaestra left from
                                        ' the previous file, or the initial one, before
                                        ' CreategComprobanteObject is called on it. NewgMaestra is
                                        ' then replaced in the version branch by
                                        ' CreategMaestraObject.
                                        NewgMaestra.XML = XMLio1.ReadTextFile(cEBook, Nothing)

                                        Dim NewComprobanteInfo As New CLS_gComprobanteInfo
                                        NewComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Nothing, NewgMaestra, 0)
                                        ' Only the exact string "3.3" takes the 3.3 path. Any
                                        ' other Version value from ImportDocument is loaded as a
                                        ' 3.2 comprobante.
                                        Dim VersionXML As String = DTResults("Version")


                                        DTResults("ResultMessage") = "Creando detalle.."
                                        ' In both branches the comprobante is loaded from the
                                        ' file. NewgMaestra is rebuilt from DTResults, and
                                        ' NewComprobanteInfo is completed from the first pass made
                                        ' at the top.
                                        If VersionXML = "3.3" Then
                                            NewComprobante3_3 = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(cEBook)
                                            NewgMaestra = CLS_IoXMLBAL.CreategMaestraObject(DTResults)
                                            NewComprobanteInfo = XMLio1.CreategComprobanteObject3_3(NewComprobanteInfo, NewComprobante3_3, cEBook)
                                            ' The discount read from the 3.3 comprobante is stored
                                            ' as Double on NewgMaestra before ResultValue captures
                                            ' the UUID.
                                            NewgMaestra.Descuento = Convert.ToDouble(GetDescuento33(NewComprobante3_3))
                                            ResultValue = NewgMaestra.uuid

                                            If IsMisatix Then
                                                ' AddendaNumOrden_Info is passed in and replaced
                                                ' with the returned value, so the same variable
                                                ' carries from file to file for the whole run. It is
                                                ' filled only when IsMisatix is set.
                                                AddendaNumOrden_Info = GetAddendaNumOrden(NewgMaestra, AddendaNumOrden_Info)
                                            End If

                                            ValesDeDespensa_Info = GetComplementoValesDeDespensa(NewgMaestra)

                                        Else
                                            ' The 3.2 path applies SetImpuestoISH to NewgMaestra,
                                            ' which the 3.3 path does not call, before building
                                            ' the comprobante info.
                                            NewComprobante32 = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(cEBook)
                                            NewgMaestra = CLS_IoXMLBAL.CreategMaestraObject(DTResults)
                                            XMLvalidator.SetImpuestoISH(NewgMaestra, NewComprobante32)
                                            NewComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(NewComprobanteInfo, NewComprobante32, cEBook)
                                            ResultValue = NewgMaestra.uuid
                                            NewgMaestra.Descuento = Convert.ToDouble(GetDescuento32(NewComprobante32))

                                            If IsMisatix Then
                                                AddendaNumOrden_Info = GetAddendaNumOrden(NewgMaestra, AddendaNumOrden_Info)
                                            End If

                                            ValesDeDespensa_Info = GetComplementoValesDeDespensa(NewgMaestra)
                                        End If

                                        ' The If operator evaluates only the chosen branch. A 3.3
                                        ' file calls only the 33 tax readers, and any other
                                        ' version only the 32 ones.
                                        Dim ListadoImpTrasladados As List(Of CLS_gTrasladosInfo) = If(VersionXML = "3.3", gDal.GetImpuestosTrasladados33G(NewComprobante3_3), gDal.GetImpuestosTrasladados32G(NewComprobante32))
                                        Dim ListadoImpRetenidos As List(Of CLS_gRetencionesInfo) = If(VersionXML = "3.3", gDal.GetImpuestosRetenidos33G(NewComprobante3_3), gDal.GetImpuestosRetenidos32G(NewComprobante32))
                                        ' Payment complements are read only for 3.3 files. For
                                        ' other versions PagosList is Nothing, and it is passed as
                                        ' such to BuildDataBooksG.
                                        Dim PagosList As List(Of Facturak.EntityObjects.Complementos.CLS_Pago) = If(VersionXML = "3.3", gDal.GetPagosG(cEBook), Nothing)

                                        If VersionXML <> "3.3" Then
                                            ' Non-3.3 files are built in one BuildDataBooksG call.
                                            ' A non-empty report is rethrown so the file is logged
                                            ' as failed with that text.
                                            Reporte = ActualBook.BuildDataBooksG(NewgMaestra, NewComprobanteInfo, ListadoImpTrasladados, ListadoImpRetenidos, PagosList,
                                                                                 ComplementoComercioExterior, cEBook, AddendaNumOrden_Info, ValesDeDespensa_Info)

                                            If String.IsNullOrEmpty(Reporte) = False Then
                                                Throw New Exception(Reporte)
                                            End If

                                        End If

                                        If VersionXML = "3.3" Then
                                            ' A 3.3 file with no payments gets one BuildDataBooksG
                                            ' call with the full file path, addenda and vales.
                                            ' Each payment otherwise gets its own call.
                                            If PagosList.Count = 0 Then
                                                Reporte = ActualBook.BuildDataBooksG(NewgMaestra, NewComprobanteInfo, ListadoImpTrasladados, ListadoImpRetenidos, PagosList, ComplementoComercioExterior, cEBook, AddendaNumOrden_Info, ValesDeDespensa_Info)

                                                If String.IsNullOrEmpty(Reporte) = False Then
                                                    Throw New Exception(Reporte)
                                                End If

                                            Else
                                                ' NewUUIDID keeps the base UUID so each suffix is
                                                ' built from it and not from the previous suffix.
                                                ' With base ABC and three payments the UUIDs are
                                                ' ABC, ABC-1 and ABC-2.
                                                Dim NewUUIDID As String = NewgMaestra.uuid
                                                For pagosI = 0 To PagosList.Count - 1 Step 1

                                                    Dim PagosListEx As New List(Of Facturak.EntityObjects.Complementos.CLS_Pago)
                                                    PagosListEx.Add(PagosList.Item(pagosI))
                                                    If pagosI > 0 Then
                                                        ' The first payment keeps the plain UUID, and later
                                                        ' ones get "-n" on both NewgMaestra and
                                                        ' NewComprobanteInfo. After the loop
                                                        ' NewgMaestra.uuid holds the last suffix, while
                                                        ' ResultValue still holds the base.
                                                        NewgMaestra.uuid = String.Format("{0}-{1}", NewUUIDID, pagosI.ToString)
                                                        NewComprobanteInfo.UUID = String.Format("{0}-{1}", NewUUIDID, pagosI.ToString)
                                                    End If

                                                    ' Per-payment calls pass an empty file path and
                                                    ' Nothing for addenda and vales. Only the
                                                    ' single-call paths above pass the file,
                                                    ' AddendaNumOrden_Info and ValesDeDespensa_Info.
                                                    Reporte = ActualBook.BuildDataBooksG(NewgMaestra, NewComprobanteInfo, ListadoImpTrasladados, ListadoImpRetenidos, PagosListEx, ComplementoComercioExterior, "", Nothing, Nothing)

                                                    If String.IsNullOrEmpty(Reporte) = False Then
                                                        Throw New Exception(Reporte)
                                                    End If

                                                Next
                                            End If

                                        End If

                                        '################### importar recibo de nomina  ############################################
                                        '############################################################################################
                                        Dim ReciboBal As New CLS_ReciboBAL
                                        ' cfdv3_2Info receives either a 3.2-shaped copy of the 3.3
                                        ' comprobante or the loaded 3.2 object itself, and
                                        ' ReciboBal reads it in either case.
                                        Dim cfdv3_2Info As New Facturak.EntityObjects.cfdv3_2.Comprobante
                                        Dim NominaList As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity) = New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
                                        Dim NominaInfo As New CFDLib.Entities.NominaEntity

                                        ' The payroll branch runs only when Origen equals "Recibos
                                        ' de Nómina" exactly, accent included. All other origins
                                        ' skip it.
                                        If NewgMaestra.Origen = "Recibos de Nómina" Then
                                            Dim RNversionXML As String = ""
                                            If VersionXML = "3.3" Then
                                                ' ReciboBal takes a Facturak.EntityObjects.cfdv3_2.Comprobante, so a 3.3
                                                ' receipt is copied into that shape. Address fields
                                                ' are blank strings and ClaveUnidad fills unidad.
                                                cfdv3_2Info.Complemento = New Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento
                                                cfdv3_2Info.Complemento.Any = NewComprobante3_3.Complemento.Any

                                                cfdv3_2Info.Emisor = New Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor
                                                cfdv3_2Info.Emisor.rfc = NewComprobante3_3.Emisor.Rfc
                                                cfdv3_2Info.Emisor.nombre = NewComprobante3_3.Emisor.Nombre

                                                cfdv3_2Info.Receptor = New Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor
                                                cfdv3_2Info.Receptor.rfc = NewComprobante3_3.Receptor.Rfc
                                                cfdv3_2Info.Receptor.nombre = NewComprobante3_3.Receptor.Nombre
                                                cfdv3_2Info.Receptor.Domicilio = New Facturak.EntityObjects.cfdv3_2.t_Ubicacion
                                                cfdv3_2Info.Receptor.Domicilio.calle = ""
                                                cfdv3_2Info.Receptor.Domicilio.noExterior = ""
                                                cfdv3_2Info.Receptor.Domicilio.noInterior = ""
                                                cfdv3_2Info.Receptor.Domicilio.referencia = ""
                                                cfdv3_2Info.Receptor.Domicilio.colonia = ""
                                                cfdv3_2Info.Receptor.Domicilio.localidad = ""
                                                cfdv3_2Info.Receptor.Domicilio.municipio = ""
                                                cfdv3_2Info.Receptor.Domicilio.estado = ""
                                                cfdv3_2Info.Receptor.Domicilio.pais = ""
                                                cfdv3_2Info.Receptor.Domicilio.codigoPostal = ""

                                                cfdv3_2Info.serie = NewComprobante3_3.Serie
                                                cfdv3_2Info.folio = NewComprobante3_3.Folio
                                                cfdv3_2Info.Moneda = NewComprobante3_3.Moneda
                                                ' The 3.3 exchange rate is stored as text in the 3.2
                                                ' shape through ToString.
                                                cfdv3_2Info.TipoCambio = NewComprobante3_3.TipoCambio.ToString
                                                cfdv3_2Info.metodoDePago = NewComprobante3_3.MetodoPago
                                                cfdv3_2Info.condicionesDePago = NewComprobante3_3.CondicionesDePago
                                                cfdv3_2Info.formaDePago = NewComprobante3_3.FormaPago
                                                cfdv3_2Info.subTotal = NewComprobante3_3.SubTotal
                                                cfdv3_2Info.total = NewComprobante3_3.Total
                                                cfdv3_2Info.Conceptos = New List(Of Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto)
                                                ' Every 3.3 concept becomes one 3.2 concept with
                                                ' quantity, description, amount, identifier, unit
                                                ' and unit price copied. The copied list keeps the
                                                ' original order, so item 0 matches.
                                                For Each concepto33 As Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In NewComprobante3_3.Conceptos
                                                    Dim concepto32 As New Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto
                                                    concepto32.cantidad = concepto33.Cantidad
                                                    concepto32.descripcion = concepto33.Descripcion
                                                    concepto32.importe = concepto33.Importe
                                                    concepto32.noIdentificacion = concepto33.NoIdentificacion
                                                    concepto32.unidad = concepto33.ClaveUnidad
                                                    concepto32.valorUnitario = concepto33.ValorUnitario
                                                    cfdv3_2Info.Conceptos.Add(concepto32)
                                                Next
                                                cfdv3_2Info.Conceptos.Item(0).descripcion = NewComprobante3_3.Conceptos.Item(0).Descripcion
                                            Else
                                                ' For 3.2 files the loaded comprobante is used as it
                                                ' is, with no conversion.
                                                cfdv3_2Info = NewComprobante32
                                            End If

                                            Dim ReciboDataSet As New DataSet
                                            ' ReadXml infers DataTables from the XML element
                                            ' names, so a Nomina element appears as a table named
                                            ' "Nomina" with its attributes as columns.
                                            ReciboDataSet.ReadXml(cEBook)
                                            Dim ReciboDataSetList As New List(Of CLS_BookDataset)
                                            Dim ReciboVersion As String = String.Empty

                                            ' Receipt datasets are built only when a Nomina table
                                            ' with at least one row exists and has a Version
                                            ' column. Otherwise ReciboDataSetList stays empty and
                                            ' no gRecibos rows are added.
                                            If Not ReciboDataSet Is Nothing And ReciboDataSet.Tables.Contains("Nomina") And ReciboDataSet.Tables.Item("Nomina").Rows.Count > 0 Then
                                                If ReciboDataSet.Tables.Item("Nomina").Columns.Contains("Version") Then
                                                    ' Only the first Nomina row's Version is checked.
                                                    ' "1.2" may yield several datasets through the list
                                                    ' call, and any other value is treated as 1.1 and
                                                    ' yields exactly one dataset.
                                                    If ReciboDataSet.Tables.Item("Nomina").Rows.Item(0).Item("Version").ToString = "1.2" Then
                                                        ReciboVersion = "1.2"
                                                        ReciboDataSetList = ReciboBal.GetNomina12BookDataSet_List(cEBook, cfdv3_2Info, NewgMaestra.uuid)
                                                    Else
                                                        ReciboVersion = "1.1"
                                                        Dim CLSdataSet As CLS_BookDataset = ReciboBal.GetNominaBookDataSet(cEBook, cfdv3_2Info, NewgMaestra.uuid)
                                                        ReciboDataSetList.Add(CLSdataSet)
                                                    End If
                                                End If
                                            End If

                                            If ReciboDataSetList.Count > 0 Then
                                                ' iMultiple numbers the datasets. The first one, 0,
                                                ' updates the rows BuildDataBooksG already produced,
                                                ' and each later one clones a gMaestra and a
                                                ' comprobante with a suffixed UUID.
                                                Dim iMultiple As Integer = 0
                                                For Each bookDataset In ReciboDataSetList
                                                    Dim tipoNomina As String = ReciboVersion
                                                    ' ClaveNomina, FechaPago and PeriodicidadPago are
                                                    ' taken from the first header row only. Every
                                                    ' gRecibos row and the gMaestra row of this dataset
                                                    ' get those values.
                                                    Dim clavenomina As String = If(Not String.IsNullOrEmpty(bookDataset.HeaderTable.Rows(0).Item("ClaveNomina").ToString), bookDataset.HeaderTable.Rows(0).Item("ClaveNomina").ToString, String.Empty)
                                                    If iMultiple > 0 Then
                                                        ' For later datasets the undashed UUID inside the
                                                        ' clave gets the index appended with no separator.
                                                        ' With UUID AB-CD and iMultiple 1, the text ABCD
                                                        ' inside the clave becomes ABCD1.
                                                        clavenomina = clavenomina.Replace(NewgMaestra.uuid.Replace("-", ""), String.Format("{0}{1}", NewgMaestra.uuid.Replace("-", ""), iMultiple.ToString))
                                                    End If
                                                    ' Convert.ToDateTime parses with the current culture
                                                    ' and the result is written as "yyyy-MM-dd H:mm:ss".
                                                    ' This formatted value goes to gMaestra, while
                                                    ' gRecibos gets the raw FechaPago.
                                                    Dim FechaPago As String = If(Not String.IsNullOrEmpty(bookDataset.HeaderTable.Rows(0).Item("FechaPago").ToString), Convert.ToDateTime(bookDataset.HeaderTable.Rows(0).Item("FechaPago")).ToString("yyyy-MM-dd H:mm:ss"), String.Empty)
                                                    Dim PeriodicidadPago As String = If(Not String.IsNullOrEmpty(bookDataset.HeaderTable.Rows(0).Item("PeriodicidadPago").ToString), bookDataset.HeaderTable.Rows(0).Item("PeriodicidadPago").ToString, String.Empty)
                                                    ' Each header row of the dataset becomes one
                                                    ' gRecibos row numbered by IdRecibo, which rises
                                                    ' once per row across all files of the batch.
                                                    For Each RNRecord As DataRow In bookDataset.HeaderTable.Rows
                                                        Dim newRowRecibo As DataRow = gRecibosTable.NewRow
                                                        newRowRecibo("NUM_DOC") = ActualBook.IdRecibo
                                                        newRowRecibo("CVE_BLOQ") = 0
                                                        ' FHA_ALTA is the moment of building, as text, and
                                                        ' USUARIO is the logged-in user's initials.
                                                        newRowRecibo("FHA_ALTA") = Date.Now.ToString("yyyy-MM-dd H:mm:ss")
                                                        newRowRecibo("USUARIO") = gUsuario.Iniciales
                                                        newRowRecibo("NUMDOCPADRE") = 0
                                                        newRowRecibo("BLQPADRE") = 0
                                                        newRowRecibo("CONT_ENC") = 1
                                                        newRowRecibo("ClaveNomina") = clavenomina
                                                        newRowRecibo("ComprobanteBookId") = 0
                                                        ' IdComprobante is the next free id, so the first
                                                        ' dataset links to IdComprobante - 1, the
                                                        ' comprobante just built. Later datasets link to
                                                        ' IdComprobante, the id the clone below takes. With
                                                        ' IdComprobante 5, dataset 0 links to 4 and dataset
                                                        ' 1 links to 5.
                                                        newRowRecibo("ComprobanteId") = ActualBook.IdComprobante - If(iMultiple <> 0, 0, 1)
                                                        ' Each column is copied only if the header table has
                                                        ' it and is set to DBNull otherwise. Header tables
                                                        ' from 1.1 and 1.2 receipts can differ in their
                                                        ' columns without breaking the copy.
                                                        newRowRecibo("TipoNomina") = If(RNRecord.Table.Columns.Contains("TipoNomina"), RNRecord.Item("TipoNomina"), DBNull.Value)
                                                        newRowRecibo("EmisorCurp") = If(RNRecord.Table.Columns.Contains("EmisorCurp"), RNRecord.Item("EmisorCurp"), DBNull.Value)
                                                        newRowRecibo("Sindicalizado") = If(RNRecord.Table.Columns.Contains("Sindicalizado"), RNRecord.Item("Sindicalizado"), DBNull.Value)
                                                        newRowRecibo("ClaveEntFed") = If(RNRecord.Table.Columns.Contains("ClaveEntFed"), RNRecord.Item("ClaveEntFed"), DBNull.Value)
                                                        newRowRecibo("SubRFCLabora") = If(RNRecord.Table.Columns.Contains("SubRFCLabora"), RNRecord.Item("SubRFCLabora"), DBNull.Value)
                                                        newRowRecibo("TipoOtroPago") = If(RNRecord.Table.Columns.Contains("TipoOtroPago"), RNRecord.Item("TipoOtroPago"), DBNull.Value)
                                                        newRowRecibo("OtroPagoClave") = If(RNRecord.Table.Columns.Contains("OtroPagoClave"), RNRecord.Item("OtroPagoClave"), DBNull.Value)
                                                        newRowRecibo("Version") = If(RNRecord.Table.Columns.Contains("Version"), RNRecord.Item("Version"), DBNull.Value)
                                                        newRowRecibo("Series_Folios") = If(RNRecord.Table.Columns.Contains("Series_Folios"), RNRecord.Item("Series_Folios"), DBNull.Value)
                                                        newRowRecibo("ConceptoPago") = If(RNRecord.Table.Columns.Contains("ConceptoPago"), RNRecord.Item("ConceptoPago"), DBNull.Value)
                                                        newRowRecibo("FormaPago") = If(RNRecord.Table.Columns.Contains("FormaPago"), RNRecord.Item("FormaPago"), DBNull.Value)
                                                        newRowRecibo("CondicionesDePago") = If(RNRecord.Table.Columns.Contains("CondicionesDePago"), RNRecord.Item("CondicionesDePago"), DBNull.Value)
                                                        newRowRecibo("MetodoPago") = If(RNRecord.Table.Columns.Contains("MetodoPago"), RNRecord.Item("MetodoPago"), DBNull.Value)
                                                        newRowRecibo("ErrorMessage") = If(RNRecord.Table.Columns.Contains("ErrorMessage"), RNRecord.Item("ErrorMessage"), DBNull.Value)
                                                        newRowRecibo("NoInterior") = If(RNRecord.Table.Columns.Contains("NoInterior"), RNRecord.Item("NoInterior"), DBNull.Value)
                                                        newRowRecibo("IdOperation") = If(RNRecord.Table.Columns.Contains("IdOperation"), RNRecord.Item("IdOperation"), DBNull.Value)
                                                        newRowRecibo("Folio") = If(RNRecord.Table.Columns.Contains("Folio"), RNRecord.Item("Folio"), DBNull.Value)
                                                        newRowRecibo("TipoRegimen") = If(RNRecord.Table.Columns.Contains("TipoRegimen"), RNRecord.Item("TipoRegimen"), DBNull.Value)
                                                        newRowRecibo("TipoPercepcion_Deduccion") = If(RNRecord.Table.Columns.Contains("TipoPercepcion_Deduccion"), RNRecord.Item("TipoPercepcion_Deduccion"), DBNull.Value)
                                                        newRowRecibo("TipoMovimiento") = If(RNRecord.Table.Columns.Contains("TipoMovimiento"), RNRecord.Item("TipoMovimiento"), DBNull.Value)
                                                        newRowRecibo("TipoJornada") = If(RNRecord.Table.Columns.Contains("TipoJornada"), RNRecord.Item("TipoJornada"), DBNull.Value)
                                                        newRowRecibo("TipoHorasExtra") = If(RNRecord.Table.Columns.Contains("TipoHorasExtra"), RNRecord.Item("TipoHorasExtra"), DBNull.Value)
                                                        newRowRecibo("TipoContrato") = If(RNRecord.Table.Columns.Contains("TipoContrato"), RNRecord.Item("TipoContrato"), DBNull.Value)
                                                        newRowRecibo("Sucursal") = If(RNRecord.Table.Columns.Contains("Sucursal"), RNRecord.Item("Sucursal"), DBNull.Value)
                                                        newRowRecibo("Serie") = If(RNRecord.Table.Columns.Contains("Serie"), RNRecord.Item("Serie"), DBNull.Value)
                                                        newRowRecibo("RiesgoPuesto") = If(RNRecord.Table.Columns.Contains("RiesgoPuesto"), RNRecord.Item("RiesgoPuesto"), DBNull.Value)
                                                        newRowRecibo("RFC") = If(RNRecord.Table.Columns.Contains("RFC"), RNRecord.Item("RFC"), DBNull.Value)
                                                        newRowRecibo("RegistroPatronal") = If(RNRecord.Table.Columns.Contains("RegistroPatronal"), RNRecord.Item("RegistroPatronal"), DBNull.Value)
                                                        newRowRecibo("RfcPatronOrigen") = If(RNRecord.Table.Columns.Contains("RfcPatronOrigen"), RNRecord.Item("RfcPatronOrigen"), DBNull.Value)
                                                        newRowRecibo("Referencia") = If(RNRecord.Table.Columns.Contains("Referencia"), RNRecord.Item("Referencia"), DBNull.Value)
                                                        newRowRecibo("RazonSocial") = If(RNRecord.Table.Columns.Contains("RazonSocial"), RNRecord.Item("RazonSocial"), DBNull.Value)
                                                        newRowRecibo("Puesto") = If(RNRecord.Table.Columns.Contains("Puesto"), RNRecord.Item("Puesto"), DBNull.Value)
                                                        newRowRecibo("PeriodicidadPago") = If(RNRecord.Table.Columns.Contains("PeriodicidadPago"), RNRecord.Item("PeriodicidadPago"), DBNull.Value)
                                                        newRowRecibo("Pais") = If(RNRecord.Table.Columns.Contains("Pais"), RNRecord.Item("Pais"), DBNull.Value)
                                                        newRowRecibo("NumSeguridadSocial") = If(RNRecord.Table.Columns.Contains("NumSeguridadSocial"), RNRecord.Item("NumSeguridadSocial"), DBNull.Value)
                                                        newRowRecibo("NumEmpleado") = If(RNRecord.Table.Columns.Contains("NumEmpleado"), RNRecord.Item("NumEmpleado"), DBNull.Value)
                                                        newRowRecibo("NoExterior") = If(RNRecord.Table.Columns.Contains("NoExterior"), RNRecord.Item("NoExterior"), DBNull.Value)
                                                        newRowRecibo("NoControl") = If(RNRecord.Table.Columns.Contains("NoControl"), RNRecord.Item("NoControl"), DBNull.Value)
                                                        newRowRecibo("Municipio") = If(RNRecord.Table.Columns.Contains("Municipio"), RNRecord.Item("Municipio"), DBNull.Value)
                                                        newRowRecibo("Moneda") = If(RNRecord.Table.Columns.Contains("Moneda"), RNRecord.Item("Moneda"), DBNull.Value)
                                                        newRowRecibo("Localidad") = If(RNRecord.Table.Columns.Contains("Localidad"), RNRecord.Item("Localidad"), DBNull.Value)
                                                        newRowRecibo("Estado") = If(RNRecord.Table.Columns.Contains("Estado"), RNRecord.Item("Estado"), DBNull.Value)
                                                        newRowRecibo("Email") = If(RNRecord.Table.Columns.Contains("Email"), RNRecord.Item("Email"), DBNull.Value)
                                                        newRowRecibo("Departamento") = If(RNRecord.Table.Columns.Contains("Departamento"), RNRecord.Item("Departamento"), DBNull.Value)
                                                        newRowRecibo("CURP") = If(RNRecord.Table.Columns.Contains("CURP"), RNRecord.Item("CURP"), DBNull.Value)
                                                        newRowRecibo("Concepto") = If(RNRecord.Table.Columns.Contains("Concepto"), RNRecord.Item("Concepto"), DBNull.Value)
                                                        newRowRecibo("Colonia") = If(RNRecord.Table.Columns.Contains("Colonia"), RNRecord.Item("Colonia"), DBNull.Value)
                                                        newRowRecibo("CodigoPostal") = If(RNRecord.Table.Columns.Contains("CodigoPostal"), RNRecord.Item("CodigoPostal"), DBNull.Value)
                                                        newRowRecibo("Clave") = If(RNRecord.Table.Columns.Contains("Clave"), RNRecord.Item("Clave"), DBNull.Value)
                                                        newRowRecibo("CLABE") = If(RNRecord.Table.Columns.Contains("CLABE"), RNRecord.Item("CLABE"), DBNull.Value)
                                                        newRowRecibo("Calle") = If(RNRecord.Table.Columns.Contains("Calle"), RNRecord.Item("Calle"), DBNull.Value)
                                                        newRowRecibo("Banco") = If(RNRecord.Table.Columns.Contains("Banco"), RNRecord.Item("Banco"), DBNull.Value)
                                                        newRowRecibo("CuentaBancaria") = If(RNRecord.Table.Columns.Contains("CuentaBancaria"), RNRecord.Item("CuentaBancaria"), DBNull.Value)
                                                        newRowRecibo("Antiguedad") = If(RNRecord.Table.Columns.Contains("Antiguedad"), RNRecord.Item("Antiguedad"), DBNull.Value)
                                                        newRowRecibo("OrigenRecurso") = If(RNRecord.Table.Columns.Contains("OrigenRecurso"), RNRecord.Item("OrigenRecurso"), DBNull.Value)
                                                        newRowRecibo("OtroPagoConcepto") = If(RNRecord.Table.Columns.Contains("OtroPagoConcepto"), RNRecord.Item("OtroPagoConcepto"), DBNull.Value)
                                                        newRowRecibo("FechaPago") = If(RNRecord.Table.Columns.Contains("FechaPago"), RNRecord.Item("FechaPago"), DBNull.Value)
                                                        newRowRecibo("FechaInicioRelLaboral") = If(RNRecord.Table.Columns.Contains("FechaInicioRelLaboral"), RNRecord.Item("FechaInicioRelLaboral"), DBNull.Value)
                                                        ' A non-empty start date of the labour relation is
                                                        ' reparsed and rewritten in "yyyy-MM-dd H:mm:ss".
                                                        ' Other dates stay as read.
                                                        If Not String.IsNullOrEmpty(newRowRecibo("FechaInicioRelLaboral").ToString) Then newRowRecibo("FechaInicioRelLaboral") = Convert.ToDateTime(RNRecord("FechaInicioRelLaboral")).ToString("yyyy-MM-dd H:mm:ss")
                                                        newRowRecibo("FechaInicialPago") = If(RNRecord.Table.Columns.Contains("FechaInicialPago"), RNRecord.Item("FechaInicialPago"), DBNull.Value)
                                                        newRowRecibo("FechaFinalPago") = If(RNRecord.Table.Columns.Contains("FechaFinalPago"), RNRecord.Item("FechaFinalPago"), DBNull.Value)
                                                        newRowRecibo("IsInGuardata") = If(RNRecord.Table.Columns.Contains("IsInGuardata"), RNRecord.Item("IsInGuardata"), DBNull.Value)
                                                        newRowRecibo("IsCanceled") = If(RNRecord.Table.Columns.Contains("IsCanceled"), RNRecord.Item("IsCanceled"), DBNull.Value)
                                                        newRowRecibo("IdBitacora") = If(RNRecord.Table.Columns.Contains("IdBitacora"), RNRecord.Item("IdBitacora"), DBNull.Value)
                                                        newRowRecibo("Procesado") = If(RNRecord.Table.Columns.Contains("Procesado"), RNRecord.Item("Procesado"), DBNull.Value)
                                                        newRowRecibo("Total") = If(RNRecord.Table.Columns.Contains("Total"), RNRecord.Item("Total"), DBNull.Value)
                                                        newRowRecibo("TipoIncapacidad") = If(RNRecord.Table.Columns.Contains("TipoIncapacidad"), RNRecord.Item("TipoIncapacidad"), DBNull.Value)
                                                        newRowRecibo("TipodeCambio") = If(RNRecord.Table.Columns.Contains("TipodeCambio"), RNRecord.Item("TipodeCambio"), DBNull.Value)
                                                        newRowRecibo("Subtotal") = If(RNRecord.Table.Columns.Contains("Subtotal"), RNRecord.Item("Subtotal"), DBNull.Value)
                                                        newRowRecibo("SalarioDiarioIntegrado") = If(RNRecord.Table.Columns.Contains("SalarioDiarioIntegrado"), RNRecord.Item("SalarioDiarioIntegrado"), DBNull.Value)
                                                        newRowRecibo("SalarioBaseCotApor") = If(RNRecord.Table.Columns.Contains("SalarioBaseCotApor"), RNRecord.Item("SalarioBaseCotApor"), DBNull.Value)
                                                        newRowRecibo("NumDiasPagados") = If(RNRecord.Table.Columns.Contains("NumDiasPagados"), RNRecord.Item("NumDiasPagados"), DBNull.Value)
                                                        newRowRecibo("IVAImporte") = If(RNRecord.Table.Columns.Contains("IVAImporte"), RNRecord.Item("IVAImporte"), DBNull.Value)
                                                        newRowRecibo("ImportePagadoHorasExtra") = If(RNRecord.Table.Columns.Contains("ImportePagadoHorasExtra"), RNRecord.Item("ImportePagadoHorasExtra"), DBNull.Value)
                                                        newRowRecibo("ImporteGravado") = If(RNRecord.Table.Columns.Contains("ImporteGravado"), RNRecord.Item("ImporteGravado"), DBNull.Value)
                                                        newRowRecibo("ImporteExento") = If(RNRecord.Table.Columns.Contains("ImporteExento"), RNRecord.Item("ImporteExento"), DBNull.Value)
                                                        newRowRecibo("HorasExtra") = If(RNRecord.Table.Columns.Contains("HorasExtra"), RNRecord.Item("HorasExtra"), DBNull.Value)
                                                        newRowRecibo("DiasIncapacidad") = If(RNRecord.Table.Columns.Contains("DiasIncapacidad"), RNRecord.Item("DiasIncapacidad"), DBNull.Value)
                                                        newRowRecibo("DiasHorasExtra") = If(RNRecord.Table.Columns.Contains("DiasHorasExtra"), RNRecord.Item("DiasHorasExtra"), DBNull.Value)
                                                        newRowRecibo("DescuentoIncapacidad") = If(RNRecord.Table.Columns.Contains("DescuentoIncapacidad"), RNRecord.Item("DescuentoIncapacidad"), DBNull.Value)
                                                        newRowRecibo("MontoRecursoPropio") = If(RNRecord.Table.Columns.Contains("MontoRecursoPropio"), RNRecord.Item("MontoRecursoPropio"), DBNull.Value)
                                                        newRowRecibo("SubPorcentajeTiempo") = If(RNRecord.Table.Columns.Contains("SubPorcentajeTiempo"), RNRecord.Item("SubPorcentajeTiempo"), DBNull.Value)
                                                        newRowRecibo("AccionValorMercado") = If(RNRecord.Table.Columns.Contains("AccionValorMercado"), RNRecord.Item("AccionValorMercado"), DBNull.Value)
                                                        newRowRecibo("AccionPrecioAlOtorgarse") = If(RNRecord.Table.Columns.Contains("AccionPrecioAlOtorgarse"), RNRecord.Item("AccionPrecioAlOtorgarse"), DBNull.Value)
                                                        newRowRecibo("JubTotalPagado") = If(RNRecord.Table.Columns.Contains("JubTotalPagado"), RNRecord.Item("JubTotalPagado"), DBNull.Value)
                                                        newRowRecibo("JubTotalParcialidad") = If(RNRecord.Table.Columns.Contains("JubTotalParcialidad"), RNRecord.Item("JubTotalParcialidad"), DBNull.Value)
                                                        newRowRecibo("JubMontoDiario") = If(RNRecord.Table.Columns.Contains("JubMontoDiario"), RNRecord.Item("JubMontoDiario"), DBNull.Value)
                                                        newRowRecibo("JubIngresoAcumulable") = If(RNRecord.Table.Columns.Contains("JubIngresoAcumulable"), RNRecord.Item("JubIngresoAcumulable"), DBNull.Value)
                                                        newRowRecibo("JubIngresoNoAcumulable") = If(RNRecord.Table.Columns.Contains("JubIngresoNoAcumulable"), RNRecord.Item("JubIngresoNoAcumulable"), DBNull.Value)
                                                        newRowRecibo("SepTotalPagado") = If(RNRecord.Table.Columns.Contains("SepTotalPagado"), RNRecord.Item("SepTotalPagado"), DBNull.Value)
                                                        newRowRecibo("SepNumAniosServicio") = If(RNRecord.Table.Columns.Contains("SepNumAniosServicio"), RNRecord.Item("SepNumAniosServicio"), DBNull.Value)
                                                        newRowRecibo("SepUltimoSueldoMensOrd") = If(RNRecord.Table.Columns.Contains("SepUltimoSueldoMensOrd"), RNRecord.Item("SepUltimoSueldoMensOrd"), DBNull.Value)
                                                        newRowRecibo("SepIngresoAcumulable") = If(RNRecord.Table.Columns.Contains("SepIngresoAcumulable"), RNRecord.Item("SepIngresoAcumulable"), DBNull.Value)
                                                        newRowRecibo("SepIngresoNoAcumulable") = If(RNRecord.Table.Columns.Contains("SepIngresoNoAcumulable"), RNRecord.Item("SepIngresoNoAcumulable"), DBNull.Value)
                                                        newRowRecibo("OtroPagoImporte") = If(RNRecord.Table.Columns.Contains("OtroPagoImporte"), RNRecord.Item("OtroPagoImporte"), DBNull.Value)
                                                        newRowRecibo("OtroPagoSubsidioCausado") = If(RNRecord.Table.Columns.Contains("OtroPagoSubsidioCausado"), RNRecord.Item("OtroPagoSubsidioCausado"), DBNull.Value)
                                                        newRowRecibo("CompensacionSaldoAFavor") = If(RNRecord.Table.Columns.Contains("CompensacionSaldoAFavor"), RNRecord.Item("CompensacionSaldoAFavor"), DBNull.Value)
                                                        newRowRecibo("CompensacionAnio") = If(RNRecord.Table.Columns.Contains("CompensacionAnio"), RNRecord.Item("CompensacionAnio"), DBNull.Value)
                                                        newRowRecibo("CompensacionRemanenteSalFav") = If(RNRecord.Table.Columns.Contains("CompensacionRemanenteSalFav"), RNRecord.Item("CompensacionRemanenteSalFav"), DBNull.Value)
                                                        newRowRecibo("DeduccionImporte") = If(RNRecord.Table.Columns.Contains("DeduccionImporte"), RNRecord.Item("DeduccionImporte"), DBNull.Value)
                                                        newRowRecibo("ImporteMonetario") = If(RNRecord.Table.Columns.Contains("ImporteMonetario"), RNRecord.Item("ImporteMonetario"), DBNull.Value)
                                                        ' The row is added to gRecibosTable, the table
                                                        ' passed earlier to AddDTToProcessG for gRecibos.
                                                        ' The next receipt takes the next NUM_DOC.
                                                        gRecibosTable.Rows.Add(newRowRecibo)
                                                        ActualBook.IdRecibo += 1
                                                    Next
                                                    ' For every dataset after the first, a gMaestra row,
                                                    ' a gComprobanteENC row and copies of its
                                                    ' gComprobanteDET rows are added. Each added row is
                                                    ' tied to the new ids so this dataset has its own
                                                    ' comprobante.
                                                    If iMultiple > 0 Then
                                                        'Add gMaestra
                                                        ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows.Add(ActualBook.AddGenericRowG(ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent, ActualBook.IdMaestra - 1))
                                                        ActualBook.IdMaestra += 1
                                                        'Add gComprobante
                                                        ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows.Add(ActualBook.AddGenericRowG(ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent, ActualBook.IdComprobante - 1))
                                                        ' The detail rows of the last comprobante are picked
                                                        ' by NUM_DOC = IdComprobante - 1 before the counter
                                                        ' advances. With IdComprobante 5 that selects
                                                        ' NUM_DOC 4.
                                                        Dim gComprobanteDetRows As DataRow() = ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Select(String.Format("NUM_DOC={0}", ActualBook.IdComprobante - 1))
                                                        For Each gcompDetRow As DataRow In gComprobanteDetRows
                                                            Dim NewgComprobanteDet As DataRow = ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.NewRow
                                                            For Each ColumnGCD As DataColumn In ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Columns
                                                                ' Every column value is copied from the source
                                                                ' detail row into a new row of the same table.
                                                                NewgComprobanteDet(ColumnGCD.ColumnName) = gcompDetRow(ColumnGCD.ColumnName)
                                                            Next
                                                            ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Add(NewgComprobanteDet)
                                                            ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).BeginEdit()
                                                            ' The appended copy is renumbered to IdComprobante,
                                                            ' the new comprobante's id, so its detail rows
                                                            ' follow the clone and not the original.
                                                            ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).Item("NUM_DOC") = ActualBook.IdComprobante
                                                            ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows(ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteDET").DataContent.Rows.Count - 1).EndEdit()
                                                        Next
                                                        ' The counter advances only after the details are
                                                        ' copied, so IdComprobante - 1 now addresses the
                                                        ' cloned header row by position.
                                                        ActualBook.IdComprobante += 1
                                                        'Update gMaestra
                                                        ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(ActualBook.IdComprobante - 1).BeginEdit()
                                                        ' The cloned header is pointed at the cloned
                                                        ' gMaestra row and given "uuid-n". For UUID ABC and
                                                        ' iMultiple 1 that is ABC-1, with a dash, unlike the
                                                        ' clave suffix.
                                                        ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(ActualBook.IdComprobante - 1).Item("IdgMaestra") = ActualBook.IdMaestra - 1
                                                        ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(ActualBook.IdComprobante - 1).Item("UUID") = String.Format("{0}-{1}", NewgMaestra.uuid, iMultiple.ToString)
                                                        ActualBook.BooksList.Find(Function(x) x.BookName = "gComprobanteENC").DataContent.Rows(ActualBook.IdComprobante - 1).EndEdit()
                                                    End If
                                                    ' Rows(IdMaestra - 1) is the gMaestra row built for
                                                    ' this file for the first dataset and the clone for
                                                    ' later ones. The payroll fields are written on it,
                                                    ' and a later clone also gets the dashed suffix.
                                                    ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows(ActualBook.IdMaestra - 1).BeginEdit()
                                                    ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows(ActualBook.IdMaestra - 1).Item("ClaveNomina") = clavenomina
                                                    ' TipoNomina in gMaestra is the description of the
                                                    ' first concept, which the 3.3 conversion copies
                                                    ' from the 3.3 comprobante.
                                                    ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows(ActualBook.IdMaestra - 1).Item("TipoNomina") = cfdv3_2Info.Conceptos.Item(0).descripcion
                                                    ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows(ActualBook.IdMaestra - 1).Item("FechaPago") = FechaPago
                                                    ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows(ActualBook.IdMaestra - 1).Item("PeriodicidadPago") = PeriodicidadPago
                                                    If iMultiple > 0 Then
                                                        ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows(ActualBook.IdMaestra - 1).Item("UUID") = String.Format("{0}-{1}", NewgMaestra.uuid, iMultiple.ToString)
                                                    End If
                                                    ActualBook.BooksList.Find(Function(x) x.BookName = ActualBook.BookName).DataContent.Rows(ActualBook.IdMaestra - 1).EndEdit()
                                                    iMultiple += 1
                                                Next
                                            End If
                                        End If

                                        '################### fin importar recibo de nomina  ############################################
                                        '############################################################################


                                        ListaDeUUID.Add(ResultValue)

                                        ' ResultValue has just been added to ListaDeUUID, so later
                                        ' files of this run with the same UUID are rejected even
                                        ' if the call below fails.
                                        Dim ComponentsBAL As New CLS_AdditionalComponentsBAL
                                        Try
                                            ' An exception from filling the clients, suppliers,
                                            ' workers and products datasets is discarded. The file
                                            ' is still counted as imported and logged "Importado
                                            ' ok".
                                            ComponentsBAL.FillAdditionalBooks(NewgMaestra.Origen, cEBook, ClientsDataset, SuppliersDataset, TrabajadorDataset, ProductDataset, SupplierProductDataset, TrabajadorProductDataset)
                                        Catch ex As Exception
                                        End Try
                                    Else
                                        ' A file that fails IsValid reaches the Catch with this
                                        ' text, and its rows are never built.
                                        Throw New Exception("El archivo XML no es válido")
                                    End If
                                Catch ex As Exception
                                    ' The message is cut with StringLimit to 100 characters plus
                                    ' "..." and then passed through sqlEscape. A non-empty
                                    ' ExecReport is what the Finally treats as failure.
                                    ExecReport = sqlEscape(StringLimit(ex.Message, 100, "..."))
                                    DTResults("ResultMessage") = ExecReport
                                Finally
                                    Dim rowBitacora As DataRow = ActualBook.BooksList.Find(Function(x) x.BookName = "gBitacora").DataContent.NewRow

                                    rowBitacora("NUM_DOC") = ActualBook.IdBitacora
                                    If String.IsNullOrEmpty(ExecReport) Then rowBitacora("IdgMaestra") = ActualBook.IdMaestra - 1
                                    ' An empty ExecReport means no exception reached the Catch, so
                                    ' the result is overwritten with "Importado ok".
                                    If String.IsNullOrEmpty(ExecReport) Then DTResults("ResultMessage") = "Importado ok"

                                    ' Fields whose DTResults value is DBNull fall back to fixed
                                    ' texts, so files ImportDocument could not read still get a
                                    ' readable log entry. Both dates are Now.Date, which keeps
                                    ' only the day.
                                    If NewBitacora Is Nothing Then NewBitacora = New CLS_BitacoraInfo
                                    NewBitacora.FileName = IIf(Not IsDBNull(DTResults("FileName")), DTResults("FileName"), "Archivo Invalido")
                                    NewBitacora.FechaImportacion = Now.Date
                                    NewBitacora.XML = IIf(Not IsDBNull(DTResults("XML")), DTResults("XML"), "No se reconoce como archivo válido.")
                                    NewBitacora.FullFileName = IIf(Not IsDBNull(DTResults("FullFileName")), DTResults("FullFileName"), "Archivo Invalido")
                                    NewBitacora.Origen = IIf(Not IsDBNull(DTResults("Origen")), DTResults("Origen"), "Desconocido")
                                    NewBitacora.FechaDeEvento = Now.Date
                                    NewBitacora.Message = DTResults("ResultMessage")
                                    NewBitacora.Usuario = gUsuario.Login
                                    NewBitacora.Evento = "Importación"
                                    ' The log entry is saved for each file before the batch's
                                    ' InsertBooksG runs. "Importado ok" therefore records that the
                                    ' file's rows were built, not that they were stored.
                                    BitacoraBal.Save(NewBitacora)

                                    ' This second fill runs for failed files too, whenever
                                    ' ImportDocument returned a non-empty Origen. It uses the file
                                    ' name from DTResults.
                                    If Not IsDBNull(DTResults("Origen")) AndAlso String.IsNullOrEmpty(DTResults("Origen")) = False Then
                                        Try
                                            ' The six flags are added in the same order as the six
                                            ' datasets passed to the other FillAdditionalBooks
                                            ' call: clients, suppliers, workers, products,
                                            ' supplier products and worker products.
                                            Dim ListParams As New List(Of Boolean)
                                            ListParams.Add(ClienteCheckEdit.Checked)
                                            ListParams.Add(ProveedorCheckEdit.Checked)
                                            ListParams.Add(TrabajadorCheckEdit.Checked)
                                            ListParams.Add(ProductoCheckEdit.Checked)
                                            ListParams.Add(ProdProveedorCheckEdit.Checked)
                                            ListParams.Add(ProdTrabajadorCheckEdit.Checked)
                                            Dim ComponentsBAL As New CLS_AdditionalComponentsBAL
                                            ComponentsBAL.FillAdditionalBooks(DTResults("Origen"), DTResults("FullFileName"), ListParams)
                                        Catch ex As Exception
                                            ' This text replaces ResultMessage only after the log
                                            ' entry was saved, so it is not in the saved bitácora
                                            ' entry.
                                            DTResults("ResultMessage") = ex.ToString()
                                        End Try
                                    End If

                                End Try
                                ' The counter rises for every file in the batch, success or
                                ' failure, and it drives both the progress text and the completion
                                ' check.
                                ArchivosProcesados += 1
                            Next

                            Dim gMaestraResult As String
                            ' InsertBooksG runs only once some file in the run has been built.
                            ' Because ListaDeUUID is never cleared, a batch in which every file
                            ' failed still calls it after an earlier batch succeeded. An empty
                            ' result means success.
                            gMaestraResult = If(ListaDeUUID.Count > 0, ActualBook.InsertBooksG, String.Empty)

                            If String.IsNullOrEmpty(gMaestraResult) Then
                                ' SAT status validation runs after each successful batch insert,
                                ' and only when the check box is ticked.
                                If ChkEValidaEstatusSAT.Checked Then ValidarDocumentosBULK(RelationalTable)
                            Else
                                ' An insert error is rethrown outside the per-file handling, so
                                ' the outer Catch shows it and no further batches run.
                                Throw New Exception(gMaestraResult)
                            End If
                            ' The run is complete when every file that had a UUID has been
                            ' processed. With 250 files and 10 without UUID, the check becomes
                            ' true after the third batch, when ArchivosProcesados reaches 241.
                            If XmlFilesList.Length - archivosvalidos = ArchivosProcesados - 1 Then
                                ImportComplete = True
                            End If
                        Next
                    End While


                End If
            End If

        Catch ex As Exception
            ' Only the exception message is shown. Files already logged and batches already
            ' inserted stay as they are.
            MessageBox.Show(ex.Message)

        Finally

        End Try

    End Sub

#End Region

End Class
End Namespace
