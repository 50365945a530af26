' Imports every XML file found under a folder into the in-memory book tables and then into the
' database, working in batches of up to 100 files. For each batch it reads each file's UUID, asks
' the data layer which of those UUIDs already exist, and builds a fresh scope whose DataAccess
' holds one book table per schema loaded at the start. Each file is then validated, parsed as a
' 3.3 or 3.2 comprobante and added through BuildDataBooksG. Payroll files get extra recibo rows
' and cloned comprobante rows. Every file, whatever its outcome, is written to the bitacora log
' through CLS_BitacoraBAL. Finally the batch is inserted with InsertBooksG and, if the option is
' checked, handed to ProcessRows.
Imports System.IO
Imports System.Xml
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA

Partial Public NotInheritable Class BookExportForm
    Inherits eBookGeneralRibbonForm


    ''' <summary>
    ''' Imports every file under FolderPath that matches the lookup pattern and whose creation time
    ''' lies in the form's date range. When ConservarDescripcion is True, the texts of txt_conceptos
    ''' and txt_descripcionAdicional are carried into each file's row; otherwise empty strings are
    ''' used. Errors in a single file are logged and the import goes on. An error outside the
    ''' per-file block, or a failed batch insert, stops the import and shows a message box. Batches
    ''' inserted before that point stay in the database.
    ''' </summary>
    Private Sub ImportDirectory(ByVal FolderPath As String, ByVal ConservarDescripcion As Boolean)

        Dim scope As BookFilterScopeA = Nothing

        ' Any exception that reaches the outer Catch ends the import and shows its message.
        ' Per-file errors are recorded inside the batch loop instead.
        Try
            ' Path of the file being processed. It is set inside the per-file Try and used by
            ' every parser and builder call for that file.
            Dim xmlPath As String = String.Empty
            ' UUID of the current file, read from maestraInfo before any payment suffix is
            ' applied. It is added to importedUuids once the file has been built.
            Dim uuid As String = String.Empty
            ' Loop flag for the outer While. It turns True only when the count check after a batch
            ' shows that every file with a UUID has been processed.
            Dim finished As Boolean = False
            ' A single CLS_BitacoraInfo is reused for every log entry. Its fields are overwritten
            ' in the Finally block before each Save.
            Dim bitacoraInfo As New CLS_BitacoraInfo()
            Dim bitacoraBAL As New CLS_BitacoraBAL()
            Dim maestraInfo As New CLS_gMaestraInfo()
            Dim maestraBAL As New CLS_gMaestraBAL()
            Dim maestraDAL As New CLS_gMaestraDAL()
            Dim comprobanteDAL As New CLS_gComprobanteDAL()
            Dim companiaBAL As New CLS_CompaniaBAL()
            Dim companiaInfo As New CLS_CompaniaInfo()
            ' Company data is loaded once and given to every per-file CLS_IoXMLBAL through
            ' FacturakInfo. That object is the one used for IsValid and SetImpuestoISH.
            companiaInfo = companiaBAL.GetCompaniaInfo()

            Dim addendaInfo As New CLS_AddendaNumOrden_Info()
            Dim valesInfo As New CLS_ValesDeDespensa_Info()
            Dim importedUuids As New List(Of String)()

            Dim maestraSchema As DataTable = maestraBAL.GetTableSchemaG(maestraDAL.BookName, StringLookup.a(1663631963))
            Dim addendaSchema As DataTable
            Dim existingUuids As DataTable
            Dim uuidTable As DataTable
            Dim comprobanteSchema As DataTable = maestraBAL.GetTableSchemaG(CStr(comprobanteDAL.BookName), StringLookup.a(1663631963))
            Dim comprobanteDetailSchema As DataTable = maestraBAL.GetTableSchemaG(CStr(comprobanteDAL.BookName), StringLookup.a(1663655631))
            Dim trasladosSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674560), StringLookup.a(1663631963))
            Dim retencionesSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674611), StringLookup.a(1663631963))
            Dim pagoSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674596), StringLookup.a(1663631963))
            Dim pagoDoctoSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674624), StringLookup.a(1663631963))
            Dim pagoImpuestoSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674712), StringLookup.a(1663631963))
            Dim pagoRetSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674747), StringLookup.a(1663631963))
            Dim pagoTrasSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674779), StringLookup.a(1663631963))
            Dim bitacoraSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674547), StringLookup.a(1663631963))
            Dim reciboSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674810), StringLookup.a(1663631963))
            Dim comercioExteriorSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674795), StringLookup.a(1663631963))
            Dim mercanciaSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674835), StringLookup.a(1663631963))
            Dim descripcionEspecificaSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674866), StringLookup.a(1663631963))
            ' The addenda schema is loaded only when _isInitialized is True. The same flag also
            ' gates its registration, its counter reset and the ReadOrderNumber calls. Those four
            ' places must change together, or a schema would be used that was never loaded.
            addendaSchema = Nothing
            If _isInitialized Then
                addendaSchema = maestraBAL.GetTableSchemaG(StringLookup.a(1663674888), StringLookup.a(1663631963))
            End If
            Dim valesSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674942), StringLookup.a(1663631963))
            Dim valesDetalleSchema As DataTable = maestraBAL.GetTableSchemaG(StringLookup.a(1663674942), StringLookup.a(1663655631))

            ' existingUuids is replaced in every batch by the result of GetListaUUIDG.
            existingUuids = New DataTable()
            uuidTable = New DataTable()
            uuidTable.Columns.Add(StringLookup.a(1663674916))
            uuidTable.Columns.Add(StringLookup.a(1663639813))

            ' An empty or Nothing path skips the whole import silently, and no message is shown.
            If Not String.IsNullOrEmpty(FolderPath) Then

                ' IIf evaluates both branches. The text editors are therefore read even when
                ' ConservarDescripcion is False, but only their values are discarded.
                Dim concepto As String = CStr(IIf(ConservarDescripcion, DirectCast(txt_conceptos, TextEdit).Text, String.Empty))
                Dim descripcionAdicional As String = CStr(IIf(ConservarDescripcion, DirectCast(txt_descripcionAdicional, TextEdit).Text, String.Empty))

                ' General configuration is read once and passed to AddXmlFileRow for every file.
                Dim generalConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().GetGeneralConfig()

                ' The file list is taken recursively from all subdirectories and filtered by
                ' creation time. The range starts at the start date, or DateTime.MinValue if none
                ' is set. It ends before the end date plus one day, or before now if none is set.
                ' For example, an end date of the 10th with no time part includes files created up
                ' to 23:59:59 on the 10th.
                Dim files As FileInfo() = New DirectoryInfo(FolderPath).GetFiles(StringLookup.a(1663636625), SearchOption.AllDirectories).Where(Function(file) file.CreationTime >= IIf(dte_fechaInicial.EditValue IsNot Nothing, dte_fechaInicial.DateTime, DateTime.MinValue) AndAlso file.CreationTime < IIf(dte_fechaFinal.EditValue IsNot Nothing, dte_fechaFinal.DateTime.AddDays(1), DateTime.Now)).ToArray()

                Dim trasladoInfo As New CLS_gTrasladosInfo()
                Dim retencionInfo As New CLS_gRetencionesInfo()

                Dim fileCounter As Integer = 1
                ' Quoted, delimited list of UUIDs that is sent to GetListaUUIDG to find UUIDs
                ' already stored in the database.
                Dim uuidList As String = String.Empty
                ' Counts files whose UUID could not be read. Such files are not processed, not
                ' logged and not counted in fileCounter.
                Dim skippedCount As Integer = 0

                ' With no matching files nothing is done and no message is shown.
                If files.Count() > 0 Then
                    While Not finished
                        ' Batches start at 0, 100, 200 and so on. With 250 files there are three
                        ' batches, and the last one holds 50 files.
                        For batchStart As Integer = 0 To files.Length - 1 Step 100
                            ' A new scope is built for every batch, so each batch gets its own
                            ' DataAccess and book tables. Nothing built in one batch carries over
                            ' to the next.
                            scope = New BookFilterScopeA(scope)
                            uuidTable.Clear()

                            For offset As Integer = 0 To 99
                                ' Ends the last, partial batch. With 250 files, the batch starting
                                ' at 200 stops when offset reaches 50, because 200 + 50 equals
                                ' files.Length.
                                If batchStart + offset = files.Length Then
                                    Exit For
                                End If

                                Dim uuidReader As New CLS_IoXMLBAL()
                                Dim fileInfo As FileInfo = files(batchStart + offset)
                                ' Only the UUID is read here. The file is fully parsed later,
                                ' inside the per-file Try.
                                Dim fileUuid As String = uuidReader.GetUUID(fileInfo.FullName)

                                ' A file without a UUID is only counted as skipped. It never
                                ' reaches the log or the duplicate check.
                                If String.IsNullOrEmpty(fileUuid) Then
                                    skippedCount += 1
                                Else
                                    Dim newUuidRow As DataRow = uuidTable.NewRow()
                                    newUuidRow(StringLookup.a(1663674916)) = fileInfo.FullName
                                    newUuidRow(StringLookup.a(1663639813)) = fileUuid
                                    uuidTable.Rows.Add(newUuidRow)

                                    ' The first UUID is wrapped between two copies of one lookup
                                    ' string. Each later UUID is added after a separator string
                                    ' and closed with the same wrapper, producing a list the data
                                    ' layer can query.
                                    If String.IsNullOrEmpty(uuidList) Then
                                        uuidList = String.Concat(StringLookup.a(1663667903), newUuidRow(StringLookup.a(1663639813)).ToString(), StringLookup.a(1663667903))
                                    Else
                                        uuidList = String.Concat(uuidList, StringLookup.a(1663674961), newUuidRow(StringLookup.a(1663639813)).ToString(), StringLookup.a(1663667903))
                                    End If
                                End If
                            Next

                            existingUuids = maestraDAL.GetListaUUIDG(uuidList)

                            scope.DataAccess = New CLS_gMaestraDAL()
                            scope.DataAccess.BooksList = New List(Of CLS_gMaestraDAL.GuardataBooks)()
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(maestraSchema, maestraDAL.BookName))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(comprobanteSchema, CStr(comprobanteDAL.BookName)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(comprobanteDetailSchema, CStr(comprobanteDAL.BookDetailName)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(trasladosSchema, StringLookup.a(1663674560)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(retencionesSchema, StringLookup.a(1663674611)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(pagoSchema, StringLookup.a(1663674596)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(pagoDoctoSchema, StringLookup.a(1663674624)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(pagoImpuestoSchema, StringLookup.a(1663674712)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(pagoRetSchema, StringLookup.a(1663674747)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(pagoTrasSchema, StringLookup.a(1663674779)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(reciboSchema, StringLookup.a(1663674810)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(bitacoraSchema, StringLookup.a(1663674547)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(comercioExteriorSchema, StringLookup.a(1663674795)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(mercanciaSchema, StringLookup.a(1663674835)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(descripcionEspecificaSchema, StringLookup.a(1663674866)))
                            If _isInitialized Then
                                scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(addendaSchema, StringLookup.a(1663674888)))
                            End If
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(valesSchema, StringLookup.a(1663674942)))
                            scope.DataAccess.BooksList.Add(scope.DataAccess.AddDTToProcessG(valesDetalleSchema, StringLookup.a(1663674952)))

                            ' Every row counter is reset because the book tables are new for this
                            ' batch. The code later uses a counter minus one as the row index of
                            ' the last row built, for example IdMaestra - 1. These resets must
                            ' stay in step with the new BooksList.
                            scope.DataAccess.IdMaestra = 0
                            scope.DataAccess.IdComprobante = 0
                            scope.DataAccess.IdImpuestoTras = 0
                            scope.DataAccess.IdImpuestoRet = 0
                            scope.DataAccess.IdPago = 0
                            scope.DataAccess.IdPagoDocto = 0
                            scope.DataAccess.IdPagoImpuesto = 0
                            scope.DataAccess.IdPagoRet = 0
                            scope.DataAccess.IdPagoTras = 0
                            scope.DataAccess.IdRecibo = 0
                            scope.DataAccess.IdBitacora = 0
                            scope.DataAccess.IdComercioExterior = 0
                            scope.DataAccess.IdComercioExteriorMercancia = 0
                            scope.DataAccess.IdMercanciaDescripcionEspecifica = 0
                            If _isInitialized Then
                                scope.DataAccess.IdAddendanumOrden = 0
                            End If
                            scope.DataAccess.IdValesDeDespensa = 0
                            scope.DataAccess.IdValesDeDespensaDET = 0

                            ' Processes each file that has a UUID, in the order it was read. Its
                            ' outcome lands in the file row's message column and is logged in the
                            ' Finally block below.
                            For Each uuidRow As DataRow In uuidTable.Rows
                                Dim errorMessage As String = String.Empty
                                ' This reader carries the company info. It is used for IsValid
                                ' and, on the 3.2 path, SetImpuestoISH.
                                Dim ioXml As New CLS_IoXMLBAL() With {.FacturakInfo = companiaInfo}
                                ' AddXmlFileRow builds the per-file row that holds the file's
                                ' data, version, origin and message columns. It is called before
                                ' the inner Try, so an exception raised here goes to the outer
                                ' Catch and ends the whole import.
                                Dim fileRow As DataRow = AddXmlFileRow(generalConfig, CStr(uuidRow(StringLookup.a(1663674916))), concepto, bitacoraInfo)

                                Dim additionalBAL As CLS_AdditionalComponentsBAL

                                Try
                                    ' The total shown is files.Count(), which includes files
                                    ' skipped for having no UUID, so the counter can end below the
                                    ' total.
                                    SplashScreenManager1.SetWaitFormDescription(String.Format(StringLookup.a(1663645325), fileCounter, files.Count()))
                                    xmlPath = CStr(uuidRow(StringLookup.a(1663674916)))

                                    ' A message from AddXmlFileRow fails this file only: it is
                                    ' logged and the import goes on with the next one.
                                    If Not String.IsNullOrEmpty(fileRow(StringLookup.a(1663666228)).ToString()) Then
                                        Throw New Exception(fileRow(StringLookup.a(1663666228)).ToString())
                                    End If

                                    ' Rejects the file if its UUID is already in the database or
                                    ' was imported earlier in this run. The row gets status 2 and
                                    ' the exception sends it to the Catch and the log, so none of
                                    ' its data is built.
                                    If existingUuids.Select(String.Format(StringLookup.a(1663674995), fileRow(StringLookup.a(1663639813)))).Count() > 0 OrElse importedUuids.Contains(CStr(fileRow(StringLookup.a(1663639813)))) Then
                                        fileRow(StringLookup.a(1663666228)) = String.Format(StringLookup.a(1663669750), fileRow(StringLookup.a(1663639779)), fileRow(StringLookup.a(1663650629)))
                                        fileRow(StringLookup.a(1663662991)) = 2
                                        Throw New Exception(StringLookup.a(1663674978))
                                    End If

                                    If ioXml.IsValid(xmlPath) Then
                                        fileRow(StringLookup.a(1663666228)) = StringLookup.a(1663669402)

                                        Dim comprobante33 As New cfdv3_3.Comprobante()
                                        Dim comprobante32 As New cfdv3_2.Comprobante()
                                        Dim ioXmlReader As New CLS_IoXMLBAL()
                                        ' The XML text is read into the current maestraInfo so
                                        ' that CreategComprobanteObject can start the comprobante
                                        ' object from it. Each version branch then replaces
                                        ' maestraInfo with an object built from the file row.
                                        maestraInfo.XML = ioXmlReader.ReadTextFile(xmlPath, Nothing)

                                        Dim comprobanteInfo As New CLS_gComprobanteInfo()
                                        comprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Nothing, maestraInfo, 0)

                                        Dim version As String = CStr(fileRow(StringLookup.a(1663638995)))
                                        fileRow(StringLookup.a(1663666228)) = StringLookup.a(1663669471)

                                        If version = StringLookup.a(1663669816) Then
                                            comprobante33 = cfdv3_3.Comprobante.LoadFromFile(xmlPath)
                                            maestraInfo = CLS_IoXMLBAL.CreategMaestraObject(fileRow)
                                            comprobanteInfo = ioXmlReader.CreategComprobanteObject3_3(comprobanteInfo, comprobante33, xmlPath)
                                            ' The discount is summed from the parsed comprobante
                                            ' and converted to Double before the books are built.
                                            maestraInfo.Descuento = Convert.ToDouble(SumDiscountV32(comprobante33))
                                            uuid = maestraInfo.uuid
                                            If _isInitialized Then
                                                ' ReadOrderNumber receives the addendaInfo left by
                                                ' the previous file and returns the one used for
                                                ' this file.
                                                addendaInfo = ReadOrderNumber(maestraInfo, addendaInfo)
                                            End If
                                            ' Food voucher data is parsed from the maestra object
                                            ' and passed to BuildDataBooksG for the non-payment
                                            ' builds.
                                            valesInfo = ParseFoodVouchers(maestraInfo)
                                        Else
                                            comprobante32 = cfdv3_2.Comprobante.LoadFromFile(xmlPath)
                                            maestraInfo = CLS_IoXMLBAL.CreategMaestraObject(fileRow)
                                            ' Only the 3.2 path calls SetImpuestoISH on the
                                            ' maestra object before the comprobante object is
                                            ' built.
                                            ioXml.SetImpuestoISH(maestraInfo, comprobante32)
                                            comprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(comprobanteInfo, comprobante32, xmlPath)
                                            uuid = maestraInfo.uuid
                                            maestraInfo.Descuento = Convert.ToDouble(SumDiscountV32(comprobante32))
                                            If _isInitialized Then
                                                addendaInfo = ReadOrderNumber(maestraInfo, addendaInfo)
                                            End If
                                            valesInfo = ParseFoodVouchers(maestraInfo)
                                        End If

                                        ' Tax lists use the 3.2 getters only when the version
                                        ' equals this second lookup value; any other version uses
                                        ' the 3.3 getters. Payments are read from the file only
                                        ' for the 3.3 version value, and are Nothing otherwise.
                                        Dim traslados As List(Of CLS_gTrasladosInfo) = If(version = StringLookup.a(1663669691), maestraDAL.GetImpuestosTrasladados32G(comprobante32), maestraDAL.GetImpuestosTrasladados33G(comprobante33))
                                        Dim retenciones As List(Of CLS_gRetencionesInfo) = If(version = StringLookup.a(1663669691), maestraDAL.GetImpuestosRetenidos32G(comprobante32), maestraDAL.GetImpuestosRetenidos33G(comprobante33))
                                        Dim pagos As List(Of CLS_Pago) = If(version = StringLookup.a(1663669816), maestraDAL.GetPagosG(xmlPath), Nothing)

                                        ' A 3.2 document is built in one call. A non-empty return
                                        ' from BuildDataBooksG is an error message, and it fails
                                        ' the file.
                                        If version = StringLookup.a(1663669691) Then
                                            Dim buildResult As String = scope.DataAccess.BuildDataBooksG(maestraInfo, comprobanteInfo, traslados, retenciones, pagos, _complementoComercioExteriorList, xmlPath, addendaInfo, valesInfo)
                                            If Not String.IsNullOrEmpty(buildResult) Then
                                                Throw New Exception(buildResult)
                                            End If
                                        End If

                                        If version = StringLookup.a(1663669816) Then
                                            ' A 3.3 document with no payments is built once, the
                                            ' same way as a 3.2 document.
                                            If pagos.Count = 0 Then
                                                Dim buildResult33 As String = scope.DataAccess.BuildDataBooksG(maestraInfo, comprobanteInfo, traslados, retenciones, pagos, _complementoComercioExteriorList, xmlPath, addendaInfo, valesInfo)
                                                If Not String.IsNullOrEmpty(buildResult33) Then
                                                    Throw New Exception(buildResult33)
                                                End If
                                            Else
                                                ' A 3.3 document with payments is built once per
                                                ' payment, each time with a one-item list. The path,
                                                ' addenda and vales are passed empty, so only the
                                                ' first build receives them. The first payment keeps
                                                ' the original UUID; later ones get the UUID
                                                ' formatted with the payment index. With three
                                                ' payments that gives the original UUID, then the
                                                ' UUID with index 1, then the UUID with index 2.
                                                Dim originalUuid As String = maestraInfo.uuid
                                                For pagoIndex As Integer = 0 To pagos.Count - 1
                                                    Dim pagoList As New List(Of CLS_Pago)()
                                                    pagoList.Add(pagos(pagoIndex))
                                                    If pagoIndex > 0 Then
                                                        maestraInfo.uuid = String.Format(StringLookup.a(1663669645), originalUuid, pagoIndex.ToString())
                                                        comprobanteInfo.UUID = String.Format(StringLookup.a(1663669645), originalUuid, pagoIndex.ToString())
                                                    End If
                                                    Dim pagoResult As String = scope.DataAccess.BuildDataBooksG(maestraInfo, comprobanteInfo, traslados, retenciones, pagoList, _complementoComercioExteriorList, String.Empty, Nothing, Nothing)
                                                    If Not String.IsNullOrEmpty(pagoResult) Then
                                                        Throw New Exception(pagoResult)
                                                    End If
                                                Next
                                            End If
                                        End If

                                        Dim reciboBAL As New CLS_ReciboBAL()
                                        Dim nominaComprobante As New cfdv3_2.Comprobante()
                                        Dim nominaEntity As New CFDLib.Entities.NominaEntity()

                                        ' Payroll path: the document is turned into extra recibo
                                        ' rows and, when it holds several payroll datasets, into
                                        ' cloned maestra and comprobante rows. This only happens
                                        ' when Origen equals the lookup value.
                                        If maestraInfo.Origen = StringLookup.a(1663638719) Then
                                            ' The recibo methods take a cfdv3_2.Comprobante, so a
                                            ' 3.3 document is copied field by field into one. The
                                            ' address fields are filled with empty strings, and
                                            ' each concept's ClaveUnidad becomes unidad.
                                            If version = StringLookup.a(1663669816) Then
                                                nominaComprobante.Complemento = New cfdv3_2.ComprobanteComplemento()
                                                nominaComprobante.Complemento.Any = comprobante33.Complemento.Any
                                                nominaComprobante.Emisor = New cfdv3_2.ComprobanteEmisor()
                                                nominaComprobante.Emisor.rfc = comprobante33.Emisor.Rfc
                                                nominaComprobante.Emisor.nombre = comprobante33.Emisor.Nombre
                                                nominaComprobante.Receptor = New cfdv3_2.ComprobanteReceptor()
                                                nominaComprobante.Receptor.rfc = comprobante33.Receptor.Rfc
                                                nominaComprobante.Receptor.nombre = comprobante33.Receptor.Nombre
                                                nominaComprobante.Receptor.Domicilio = New cfdv3_2.t_Ubicacion()
                                                nominaComprobante.Receptor.Domicilio.calle = String.Empty
                                                nominaComprobante.Receptor.Domicilio.noExterior = String.Empty
                                                nominaComprobante.Receptor.Domicilio.noInterior = String.Empty
                                                nominaComprobante.Receptor.Domicilio.referencia = String.Empty
                                                nominaComprobante.Receptor.Domicilio.colonia = String.Empty
                                                nominaComprobante.Receptor.Domicilio.localidad = String.Empty
                                                nominaComprobante.Receptor.Domicilio.municipio = String.Empty
                                                nominaComprobante.Receptor.Domicilio.estado = String.Empty
                                                nominaComprobante.Receptor.Domicilio.pais = String.Empty
                                                nominaComprobante.Receptor.Domicilio.codigoPostal = String.Empty
                                                nominaComprobante.serie = comprobante33.Serie
                                                nominaComprobante.folio = comprobante33.Folio
                                                nominaComprobante.Moneda = comprobante33.Moneda
                                                nominaComprobante.TipoCambio = comprobante33.TipoCambio.ToString()
                                                nominaComprobante.metodoDePago = comprobante33.MetodoPago
                                                nominaComprobante.condicionesDePago = comprobante33.CondicionesDePago
                                                nominaComprobante.formaDePago = comprobante33.FormaPago
                                                nominaComprobante.subTotal = comprobante33.SubTotal
                                                nominaComprobante.total = comprobante33.Total
                                                nominaComprobante.Conceptos = New List(Of cfdv3_2.ComprobanteConcepto)()

                                                For Each conceptoV33 As cfdv3_3.ComprobanteConcepto In comprobante33.Conceptos
                                                    Dim conceptoV32 As New cfdv3_2.ComprobanteConcepto()
                                                    conceptoV32.cantidad = conceptoV33.Cantidad
                                                    conceptoV32.descripcion = conceptoV33.Descripcion
                                                    conceptoV32.importe = conceptoV33.Importe
                                                    conceptoV32.noIdentificacion = conceptoV33.NoIdentificacion
                                                    conceptoV32.unidad = conceptoV33.ClaveUnidad
                                                    conceptoV32.valorUnitario = conceptoV33.ValorUnitario
                                                    nominaComprobante.Conceptos.Add(conceptoV32)
                                                Next

                                                nominaComprobante.Conceptos(0).descripcion = comprobante33.Conceptos(0).Descripcion
                                            Else
                                                ' A 3.2 document is used directly as the payroll
                                                ' comprobante.
                                                nominaComprobante = comprobante32
                                            End If

                                            Dim nominaDataSet As New DataSet()
                                            ' The file is read a second time, as a DataSet, with
                                            ' DTDs ignored and no resolver, only to find the
                                            ' payroll version value in one of its tables.
                                            Using xmlFileReader As XmlReader = XmlReader.Create(xmlPath, New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing})
                                                nominaDataSet.ReadXml(xmlFileReader)
                                            End Using

                                            Dim bookDatasets As New List(Of CLS_BookDataset)()

                                            ' Recibo datasets are built only if the expected table
                                            ' exists, has at least one row and has the version
                                            ' column. Otherwise bookDatasets stays empty and no
                                            ' recibo rows are added.
                                            If nominaDataSet IsNot Nothing AndAlso nominaDataSet.Tables.Contains(StringLookup.a(1663638948)) AndAlso nominaDataSet.Tables(StringLookup.a(1663638948)).Rows.Count > 0 AndAlso nominaDataSet.Tables(StringLookup.a(1663638948)).Columns.Contains(StringLookup.a(1663638995)) Then
                                                ' If the first row's version equals the lookup
                                                ' value, GetNomina12BookDataSet_List can return
                                                ' several datasets; otherwise GetNominaBookDataSet
                                                ' returns exactly one.
                                                If nominaDataSet.Tables(StringLookup.a(1663638948)).Rows(0)(StringLookup.a(1663638995)).ToString() = StringLookup.a(1663638977) Then
                                                    bookDatasets = reciboBAL.GetNomina12BookDataSet_List(xmlPath, nominaComprobante, maestraInfo.uuid)
                                                Else
                                                    Dim nominaBookDataset As CLS_BookDataset = reciboBAL.GetNominaBookDataSet(xmlPath, nominaComprobante, maestraInfo.uuid)
                                                    bookDatasets.Add(nominaBookDataset)
                                                End If
                                            End If

                                            If bookDatasets.Count > 0 Then
                                                Dim datasetIndex As Integer = 0

                                                For Each bookDataset As CLS_BookDataset In bookDatasets
                                                    ' Title, date and extra value are taken from the
                                                    ' first header row and later written onto the
                                                    ' maestra row of this dataset.
                                                    Dim reciboTitle As String = If(Not String.IsNullOrEmpty(bookDataset.HeaderTable.Rows(0)(StringLookup.a(1663676124)).ToString()), bookDataset.HeaderTable.Rows(0)(StringLookup.a(1663676124)).ToString(), String.Empty)

                                                    If datasetIndex > 0 Then
                                                        ' From the second dataset on, the UUID, with one
                                                        ' lookup substring removed, is replaced inside the
                                                        ' title by a version formatted with the dataset
                                                        ' index. This keeps each title distinct.
                                                        reciboTitle = reciboTitle.Replace(maestraInfo.uuid.Replace(StringLookup.a(1663669653), String.Empty), String.Format(StringLookup.a(1663675011), maestraInfo.uuid.Replace(StringLookup.a(1663669653), String.Empty), datasetIndex.ToString()))
                                                    End If

                                                    ' An empty date stays empty. A non-empty value is
                                                    ' converted and formatted, and an unconvertible
                                                    ' value throws and fails the whole file.
                                                    Dim reciboFecha As String = If(String.IsNullOrEmpty(bookDataset.HeaderTable.Rows(0)(StringLookup.a(1663662487)).ToString()), String.Empty, Convert.ToDateTime(bookDataset.HeaderTable.Rows(0)(StringLookup.a(1663662487))).ToString(StringLookup.a(1663675070)))
                                                    Dim reciboDato As String = If(Not String.IsNullOrEmpty(bookDataset.HeaderTable.Rows(0)(StringLookup.a(1663661099)).ToString()), bookDataset.HeaderTable.Rows(0)(StringLookup.a(1663661099)).ToString(), String.Empty)

                                                    ' One recibo row is built for each header row. Every
                                                    ' source column is copied if the header table has it
                                                    ' and set to DBNull if it does not, so datasets with
                                                    ' fewer columns still fit the schema.
                                                    For Each headerRow As DataRow In bookDataset.HeaderTable.Rows
                                                        Dim reciboRow As DataRow = reciboSchema.NewRow()
                                                        reciboRow(StringLookup.a(1663658414)) = scope.DataAccess.IdRecibo
                                                        reciboRow(StringLookup.a(1663675097)) = 0
                                                        reciboRow(StringLookup.a(1663675094)) = DateTime.Now.ToString(StringLookup.a(1663675070))
                                                        ' The user's initials come from the global user
                                                        ' object.
                                                        reciboRow(StringLookup.a(1663675079)) = [GLOBAL].gUsuario.Iniciales
                                                        reciboRow(StringLookup.a(1663675125)) = 0
                                                        reciboRow(StringLookup.a(1663675111)) = 0
                                                        reciboRow(StringLookup.a(1663675156)) = 1
                                                        reciboRow(StringLookup.a(1663676124)) = reciboTitle
                                                        reciboRow(StringLookup.a(1663675141)) = 0
                                                        reciboRow(StringLookup.a(1663675181)) = scope.DataAccess.IdComprobante - If(datasetIndex <> 0, 0, 1)
                                                        reciboRow(StringLookup.a(1663663082)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663663082)), headerRow(StringLookup.a(1663663082)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675217)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675217)), headerRow(StringLookup.a(1663675217)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675200)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675200)), headerRow(StringLookup.a(1663675200)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675252)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675252)), headerRow(StringLookup.a(1663675252)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675238)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675238)), headerRow(StringLookup.a(1663675238)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675275)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675275)), headerRow(StringLookup.a(1663675275)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675324)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675324)), headerRow(StringLookup.a(1663675324)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663638995)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663638995)), headerRow(StringLookup.a(1663638995)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675296)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675296)), headerRow(StringLookup.a(1663675296)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675348)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675348)), headerRow(StringLookup.a(1663675348)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675385)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675385)), headerRow(StringLookup.a(1663675385)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663675369)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663675369)), headerRow(StringLookup.a(1663675369)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673361)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673361)), headerRow(StringLookup.a(1663673361)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673344)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673344)), headerRow(StringLookup.a(1663673344)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673397)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673397)), headerRow(StringLookup.a(1663673397)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673380)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673380)), headerRow(StringLookup.a(1663673380)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663650629)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663650629)), headerRow(StringLookup.a(1663650629)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673430)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673430)), headerRow(StringLookup.a(1663673430)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673464)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673464)), headerRow(StringLookup.a(1663673464)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673497)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673497)), headerRow(StringLookup.a(1663673497)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673484)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673484)), headerRow(StringLookup.a(1663673484)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673534)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673534)), headerRow(StringLookup.a(1663673534)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673509)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673509)), headerRow(StringLookup.a(1663673509)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663670890)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663670890)), headerRow(StringLookup.a(1663670890)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663639779)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663639779)), headerRow(StringLookup.a(1663639779)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673558)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673558)), headerRow(StringLookup.a(1663673558)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663640788)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663640788)), headerRow(StringLookup.a(1663640788)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673595)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673595)), headerRow(StringLookup.a(1663673595)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673568)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673568)), headerRow(StringLookup.a(1663673568)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673622)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673622)), headerRow(StringLookup.a(1663673622)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673657)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673657)), headerRow(StringLookup.a(1663673657)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673643)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673643)), headerRow(StringLookup.a(1663673643)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663661099)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663661099)), headerRow(StringLookup.a(1663661099)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673638)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673638)), headerRow(StringLookup.a(1663673638)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673683)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673683)), headerRow(StringLookup.a(1663673683)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673722)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673722)), headerRow(StringLookup.a(1663673722)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673708)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673708)), headerRow(StringLookup.a(1663673708)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673759)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673759)), headerRow(StringLookup.a(1663673759)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673743)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673743)), headerRow(StringLookup.a(1663673743)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663640062)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663640062)), headerRow(StringLookup.a(1663640062)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673791)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673791)), headerRow(StringLookup.a(1663673791)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673775)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673775)), headerRow(StringLookup.a(1663673775)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673818)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673818)), headerRow(StringLookup.a(1663673818)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673814)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673814)), headerRow(StringLookup.a(1663673814)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673851)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673851)), headerRow(StringLookup.a(1663673851)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673844)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673844)), headerRow(StringLookup.a(1663673844)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673829)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673829)), headerRow(StringLookup.a(1663673829)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673875)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673875)), headerRow(StringLookup.a(1663673875)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663651281)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663651281)), headerRow(StringLookup.a(1663651281)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673860)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673860)), headerRow(StringLookup.a(1663673860)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673904)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673904)), headerRow(StringLookup.a(1663673904)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673900)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673900)), headerRow(StringLookup.a(1663673900)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673944)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673944)), headerRow(StringLookup.a(1663673944)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673935)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673935)), headerRow(StringLookup.a(1663673935)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673982)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673982)), headerRow(StringLookup.a(1663673982)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673954)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673954)), headerRow(StringLookup.a(1663673954)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663662487)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663662487)), headerRow(StringLookup.a(1663662487)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663673995)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663673995)), headerRow(StringLookup.a(1663673995)), DBNull.Value)
                                                        If Not String.IsNullOrEmpty(reciboRow(StringLookup.a(1663673995)).ToString()) Then
                                                            reciboRow(StringLookup.a(1663673995)) = Convert.ToDateTime(headerRow(StringLookup.a(1663673995))).ToString(StringLookup.a(1663675070))
                                                        End If
                                                        reciboRow(StringLookup.a(1663674039)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674039)), headerRow(StringLookup.a(1663674039)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674076)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674076)), headerRow(StringLookup.a(1663674076)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674051)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674051)), headerRow(StringLookup.a(1663674051)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674100)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674100)), headerRow(StringLookup.a(1663674100)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663671003)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663671003)), headerRow(StringLookup.a(1663671003)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663658430)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663658430)), headerRow(StringLookup.a(1663658430)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663635224)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663635224)), headerRow(StringLookup.a(1663635224)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674087)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674087)), headerRow(StringLookup.a(1663674087)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674125)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674125)), headerRow(StringLookup.a(1663674125)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663635415)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663635415)), headerRow(StringLookup.a(1663635415)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674174)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674174)), headerRow(StringLookup.a(1663674174)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674205)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674205)), headerRow(StringLookup.a(1663674205)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674180)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674180)), headerRow(StringLookup.a(1663674180)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674219)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674219)), headerRow(StringLookup.a(1663674219)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674266)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674266)), headerRow(StringLookup.a(1663674266)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674296)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674296)), headerRow(StringLookup.a(1663674296)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674287)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674287)), headerRow(StringLookup.a(1663674287)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674323)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674323)), headerRow(StringLookup.a(1663674323)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674306)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674306)), headerRow(StringLookup.a(1663674306)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663674344)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663674344)), headerRow(StringLookup.a(1663674344)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672351)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672351)), headerRow(StringLookup.a(1663672351)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672376)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672376)), headerRow(StringLookup.a(1663672376)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672355)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672355)), headerRow(StringLookup.a(1663672355)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672397)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672397)), headerRow(StringLookup.a(1663672397)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672436)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672436)), headerRow(StringLookup.a(1663672436)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672466)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672466)), headerRow(StringLookup.a(1663672466)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672505)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672505)), headerRow(StringLookup.a(1663672505)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672483)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672483)), headerRow(StringLookup.a(1663672483)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672534)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672534)), headerRow(StringLookup.a(1663672534)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672563)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672563)), headerRow(StringLookup.a(1663672563)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672606)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672606)), headerRow(StringLookup.a(1663672606)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672581)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672581)), headerRow(StringLookup.a(1663672581)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672623)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672623)), headerRow(StringLookup.a(1663672623)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672650)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672650)), headerRow(StringLookup.a(1663672650)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672695)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672695)), headerRow(StringLookup.a(1663672695)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672722)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672722)), headerRow(StringLookup.a(1663672722)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672760)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672760)), headerRow(StringLookup.a(1663672760)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672742)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672742)), headerRow(StringLookup.a(1663672742)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672772)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672772)), headerRow(StringLookup.a(1663672772)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672813)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672813)), headerRow(StringLookup.a(1663672813)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672847)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672847)), headerRow(StringLookup.a(1663672847)), DBNull.Value)
                                                        reciboRow(StringLookup.a(1663672884)) = If(headerRow.Table.Columns.Contains(StringLookup.a(1663672884)), headerRow(StringLookup.a(1663672884)), DBNull.Value)
                                                        ' Rows are added straight to reciboSchema, the
                                                        ' schema table loaded before the batches.
                                                        reciboSchema.Rows.Add(reciboRow)
                                                        scope.DataAccess.IdRecibo += 1
                                                    Next

                                                    ' For a later dataset, a copy of the last maestra
                                                    ' row is built with AddGenericRowG and added, and
                                                    ' IdMaestra moves to it. The last comprobante row is
                                                    ' copied the same way.
                                                    If datasetIndex > 0 Then
                                                        scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsOne).DataContent.Rows.Add(scope.DataAccess.AddGenericRowG(scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsTwo).DataContent, scope.DataAccess.IdMaestra - 1))
                                                        scope.DataAccess.IdMaestra += 1

                                                        scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook01).DataContent.Rows.Add(scope.DataAccess.AddGenericRowG(scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook02).DataContent, scope.DataAccess.IdComprobante - 1))

                                                        ' Detail rows whose key matches the last comprobante
                                                        ' row, IdComprobante - 1, are selected. Each one is
                                                        ' cloned column by column into a new detail row.
                                                        Dim detalleRows As DataRow() = scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook03).DataContent.Select(String.Format(StringLookup.a(1663672925), scope.DataAccess.IdComprobante - 1))
                                                        For Each detalleRow As DataRow In detalleRows
                                                            Dim newDetalleRow As DataRow = scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook04).DataContent.NewRow()
                                                            ' Copies by column name, so every column of the
                                                            ' target detail book must also exist in the selected
                                                            ' detail rows.
                                                            For Each column As DataColumn In scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook05).DataContent.Columns
                                                                newDetalleRow(column.ColumnName) = detalleRow(column.ColumnName)
                                                            Next
                                                            scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook06).DataContent.Rows.Add(newDetalleRow)
                                                            scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook07).DataContent.Rows(scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook08).DataContent.Rows.Count - 1).BeginEdit()
                                                            ' The cloned detail row is pointed at the new
                                                            ' comprobante id. For example, with IdComprobante at
                                                            ' 5, copies of the detail rows of comprobante 4 get
                                                            ' the value 5.
                                                            scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook09).DataContent.Rows(scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook10).DataContent.Rows.Count - 1)(StringLookup.a(1663658414)) = scope.DataAccess.IdComprobante
                                                            scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook11).DataContent.Rows(scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook12).DataContent.Rows.Count - 1).EndEdit()
                                                        Next

                                                        ' After the increment, the row at IdComprobante - 1
                                                        ' is the cloned comprobante. It is linked to the
                                                        ' cloned maestra row and given the UUID formatted
                                                        ' with the dataset index.
                                                        scope.DataAccess.IdComprobante += 1
                                                        scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook13).DataContent.Rows(scope.DataAccess.IdComprobante - 1).BeginEdit()
                                                        scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook14).DataContent.Rows(scope.DataAccess.IdComprobante - 1)(StringLookup.a(1663670983)) = scope.DataAccess.IdMaestra - 1
                                                        scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook15).DataContent.Rows(scope.DataAccess.IdComprobante - 1)(StringLookup.a(1663639813)) = String.Format(StringLookup.a(1663669645), maestraInfo.uuid, datasetIndex.ToString())
                                                        scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook16).DataContent.Rows(scope.DataAccess.IdComprobante - 1).EndEdit()
                                                    End If

                                                    ' The maestra row of the current dataset is updated
                                                    ' in one edit. For dataset 0 that is the row from
                                                    ' BuildDataBooksG; for later ones it is the clone.
                                                    ' Title, first concept description, date and extra
                                                    ' value are set, plus the indexed UUID from the
                                                    ' second dataset on.
                                                    scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsThree).DataContent.Rows(scope.DataAccess.IdMaestra - 1).BeginEdit()
                                                    scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsFour).DataContent.Rows(scope.DataAccess.IdMaestra - 1)(StringLookup.a(1663676124)) = reciboTitle
                                                    scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsFive).DataContent.Rows(scope.DataAccess.IdMaestra - 1)(StringLookup.a(1663663082)) = nominaComprobante.Conceptos(0).descripcion
                                                    scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsSix).DataContent.Rows(scope.DataAccess.IdMaestra - 1)(StringLookup.a(1663662487)) = reciboFecha
                                                    scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsSeven).DataContent.Rows(scope.DataAccess.IdMaestra - 1)(StringLookup.a(1663661099)) = reciboDato
                                                    If datasetIndex > 0 Then
                                                        scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsEight).DataContent.Rows(scope.DataAccess.IdMaestra - 1)(StringLookup.a(1663639813)) = String.Format(StringLookup.a(1663669645), maestraInfo.uuid, datasetIndex.ToString())
                                                    End If
                                                    scope.DataAccess.BooksList.Find(AddressOf scope.IsSameBookAsNine).DataContent.Rows(scope.DataAccess.IdMaestra - 1).EndEdit()

                                                    datasetIndex += 1
                                                Next
                                            End If
                                        End If

                                        ' The file is recorded as imported only after all its
                                        ' books were built. A failing file never blocks a later
                                        ' file with the same UUID.
                                        importedUuids.Add(uuid)

                                        additionalBAL = New CLS_AdditionalComponentsBAL()
                                        ' Any error from FillAdditionalBooks is discarded here, so
                                        ' it never fails the file.
                                        Try
                                            additionalBAL.FillAdditionalBooks(maestraInfo.Origen, xmlPath, _bookDatasetBooks, _bookDatasetAuthors, _bookDatasetPublishers, _bookDatasetCategories, _bookDatasetLanguages, _bookDatasetLinks)
                                        Catch fillEx As Exception
                                        End Try
                                    Else
                                        ' Invalid XML fails the file. This fixed text becomes the
                                        ' logged message through the Catch below.
                                        Throw New Exception("El archivo XML no es válido.")
                                    End If

                                Catch fileEx As Exception
                                    ' The exception text is passed through Funciones.StringLimit
                                    ' with a limit of 100 and through Funciones.sqlEscape. It then
                                    ' becomes both the file's message and the flag that marks the
                                    ' file as failed.
                                    errorMessage = Funciones.sqlEscape(Funciones.StringLimit(fileEx.Message, 100, StringLookup.a(1663675462)))
                                    fileRow(StringLookup.a(1663666228)) = errorMessage

                                Finally
                                    Dim bitacoraRow As DataRow = scope.DataAccess.BooksList.Find(AddressOf PredicateCache.Instance.MatchBook17).DataContent.NewRow()
                                    bitacoraRow(StringLookup.a(1663658414)) = scope.DataAccess.IdBitacora

                                    If String.IsNullOrEmpty(errorMessage) Then
                                        bitacoraRow(StringLookup.a(1663670983)) = scope.DataAccess.IdMaestra - 1
                                    End If

                                    ' A file that ends without an exception always gets the
                                    ' success message, replacing any progress text set earlier.
                                    If String.IsNullOrEmpty(errorMessage) Then
                                        fileRow(StringLookup.a(1663666228)) = StringLookup.a(1663669598)
                                    End If

                                    If bitacoraInfo Is Nothing Then
                                        bitacoraInfo = New CLS_BitacoraInfo()
                                    End If

                                    ' Missing column values are replaced by lookup defaults before
                                    ' the log entry is filled. The entry is saved right away
                                    ' through bitacoraBAL, once per processed file, on both
                                    ' success and failure.
                                    bitacoraInfo.FileName = CStr(IIf(Not IsDBNull(fileRow(StringLookup.a(1663649454))), fileRow(StringLookup.a(1663649454)), StringLookup.a(1663672911)))
                                    bitacoraInfo.FechaImportacion = Now.Date
                                    bitacoraInfo.XML = CStr(IIf(Not IsDBNull(fileRow(StringLookup.a(1663670945))), fileRow(StringLookup.a(1663670945)), StringLookup.a(1663672948)))
                                    bitacoraInfo.FullFileName = CStr(IIf(Not IsDBNull(fileRow(StringLookup.a(1663664814))), fileRow(StringLookup.a(1663664814)), StringLookup.a(1663672911)))
                                    bitacoraInfo.Origen = CStr(IIf(Not IsDBNull(fileRow(StringLookup.a(1663635089))), fileRow(StringLookup.a(1663635089)), StringLookup.a(1663672974)))
                                    bitacoraInfo.FechaDeEvento = Now.Date
                                    ' The logged message is whatever the file row holds at this
                                    ' point: the success text or the limited exception text.
                                    bitacoraInfo.Message = CStr(fileRow(StringLookup.a(1663666228)))
                                    bitacoraInfo.Usuario = [GLOBAL].gUsuario.Login
                                    bitacoraInfo.Evento = StringLookup.a(1663673008)
                                    bitacoraBAL.Save(bitacoraInfo)

                                    If Not IsDBNull(fileRow(StringLookup.a(1663635089))) AndAlso Not String.IsNullOrEmpty(CStr(fileRow(StringLookup.a(1663635089)))) Then
                                        Try
                                            Dim additionalBooks As New List(Of Boolean)()
                                            additionalBooks.Add(chk_Complemento1.Checked)
                                            additionalBooks.Add(chk_Complemento2.Checked)
                                            additionalBooks.Add(chk_Complemento3.Checked)
                                            additionalBooks.Add(chk_Complemento4.Checked)
                                            additionalBooks.Add(chk_Complemento5.Checked)
                                            additionalBooks.Add(chk_Complemento6.Checked)
                                            Call New CLS_AdditionalComponentsBAL().FillAdditionalBooks(CStr(fileRow(StringLookup.a(1663635089))), CStr(fileRow(StringLookup.a(1663664814))), additionalBooks)
                                        Catch additionalEx As Exception
                                            fileRow(StringLookup.a(1663666228)) = additionalEx.ToString()
                                        End Try
                                    End If
                                End Try

                                fileCounter += 1
                            Next

                            ' The batch's books are inserted only if at least one UUID has been
                            ' imported so far in the run. A non-empty result is an error message
                            ' and goes to the outer Catch, which ends the import.
                            Dim insertResult As String = If(importedUuids.Count > 0, scope.DataAccess.InsertBooksG(), String.Empty)
                            If Not String.IsNullOrEmpty(insertResult) Then
                                Throw New Exception(insertResult)
                            End If
                            ' When the processing option is checked, the maestra schema table is
                            ' passed to ProcessRows after each batch's insert.
                            If chk_procesar.Checked Then
                                ProcessRows(maestraSchema)
                            End If

                            ' Checks after each batch whether every file with a UUID has been
                            ' processed. With 250 files and 10 skipped, fileCounter reaches 241
                            ' after 240 files, and 250 - 10 equals 241 - 1, so finished becomes
                            ' True.
                            If files.Length - skippedCount = fileCounter - 1 Then
                                finished = True
                            End If
                        Next
                    End While
                End If

            End If

        Catch ex As Exception
            ' Shows only the exception message. Batches inserted before the failure are not rolled
            ' back.
            XtraMessageBox.Show(ex.Message)
        End Try

    End Sub


End Class
