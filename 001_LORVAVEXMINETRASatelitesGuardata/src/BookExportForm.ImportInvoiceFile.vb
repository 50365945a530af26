' Imports a single CFDI XML file into a set of in-memory books and then writes them to the
' database in one insert. Empty DataTables are loaded from each book's schema and registered by
' name in a CLS_gMaestraDAL builder. BuildDataBooksG fills those tables from the parsed 3.2 or 3.3
' document. Payroll data then adds receipt rows and, for each extra payroll book, copies of the
' maestra and comprobante rows. The builder's Id counters act as shared state: each counter holds
' a book's row count, so Id - 1 indexes that book's newest row. A log entry is saved in the
' Finally block before the insert runs, and the insert happens only when the build got all the way
' through.
Imports System.Xml
Imports CFDLib
Imports CFDLib.Entities
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Resources

Partial Public NotInheritable Class BookExportForm
    Inherits eBookGeneralRibbonForm


#Region "Procedimientos Auxiliares"

    ''' <summary>
    ''' Imports one CFDI file. It rejects duplicates, builds the books in memory, splits payments
    ''' and payroll complements into separate records, logs the outcome, and inserts everything only
    ''' when the whole file succeeded. An empty filePath does nothing. Errors outside the inner Try
    ''' end the method with no log entry and are shown to the user.
    ''' </summary>
    Private Sub ImportInvoiceFile(filePath As String, applyFilter As Boolean)
        ' Anything thrown before the inner Try, or after its Finally, lands in the Catch at the
        ' end of the method. That includes the rejection from AddXmlFileRow and any error text
        ' returned by the insert.
        Try

#Region "Declaración de variables"
            Dim xmlPath As String = String.Empty
            ' Captures the document's original UUID before payments are split. It stays unsuffixed
            ' even when eFacturakInfoLocal.uuid later gets an index appended, and it is the value
            ' recorded as the success marker.
            Dim uuid As String = String.Empty
            Dim bitacoraInfo As New CLS_BitacoraInfo
            Dim bllGeneric As New CLS_BitacoraBAL
            ' Holds the raw XML text first and is then replaced by CreategMaestraObject. The
            ' comprobante object is built from it in between those two steps.
            Dim eFacturakInfoLocal As New CLS_gMaestraInfo
            Dim mBAL As New CLS_gMaestraBAL
            Dim maestraDAL As New CLS_gMaestraDAL
            Dim comprobanteDAL As New CLS_gComprobanteDAL

            Dim cp_BAL As New CLS_CompaniaBAL
            Dim cp_Info As New CLS_CompaniaInfo
            Dim addendaInfo As New CLS_AddendaNumOrden_Info
            Dim valesInfo As New CLS_ValesDeDespensa_Info

            ' Company data is read once here and handed to ioXML32BAL as FacturakInfo. That is the
            ' instance used for IsValid and SetImpuestoISH.
            cp_Info = cp_BAL.GetCompaniaInfo()
            ' Receives an entry only when the inner Try reaches the end of the build. The insert
            ' is gated on this list being non-empty, so it works as the success flag for the whole
            ' file.
            Dim notNeededBitacora As New List(Of String)
#End Region

#Region "Declaraciones de clases y libros para importar"

            ' Libro basico del Documento
            Dim headerTable As DataTable = mBAL.GetTableSchemaG(maestraDAL.BookName, BookColumns.Folio_fiscal)
            ' detailTable and DocumentosDetail come from the same comprobante schema but are keyed
            ' on different columns. DocumentosDetail is registered under the comprobante detail
            ' book name rather than the header name.
            Dim detailTable As DataTable = mBAL.GetTableSchemaG(CStr(comprobanteDAL.BookName), BookColumns.Folio_fiscal)
            Dim DocumentosDetail As DataTable = mBAL.GetTableSchemaG(CStr(comprobanteDAL.BookName), BookColumns.Folio_fiscal_DET)
            Dim ImpuestosTrasladadosHeader As DataTable = mBAL.GetTableSchemaG(BOOK_ImpuestosTrasladados, BookColumns.Folio_fiscal)
            Dim ImpuestosTrasladadosDetail As DataTable = mBAL.GetTableSchemaG(BOOK_ImpuestosTrasladados_DET, BookColumns.Folio_fiscal)
            Dim ImpuestosRetenidosHeader As DataTable = mBAL.GetTableSchemaG(BOOK_ImpuestosRetenidos, BookColumns.Folio_fiscal)
            Dim ImpuestosRetenidosDetail As DataTable = mBAL.GetTableSchemaG(BOOK_ImpuestosRetenidos_det, BookColumns.Folio_fiscal)
            Dim publisherHeaderTable As DataTable = mBAL.GetTableSchemaG(BOOK_Publisher32, BookColumns.Folio_fiscal)
            Dim publisherDetailTable As DataTable = mBAL.GetTableSchemaG(BOOK_PublisherDetailName32, BookColumns.Folio_fiscal)
            Dim PagosHeader As DataTable = mBAL.GetTableSchemaG(BOOK_PLPagos, BookColumns.Folio_fiscal)
            Dim bitacoraHeader As DataTable = mBAL.GetTableSchemaG(BOOK_Bitacora, BookColumns.Folio_fiscal)
            Dim ReciboHeader As DataTable = mBAL.GetTableSchemaG(BOOK_Recibo, BookColumns.Folio_fiscal)
            Dim comercioexHeader As DataTable = mBAL.GetTableSchemaG(BOOK_ComercioExterior, BookColumns.Folio_fiscal)
            Dim comercioexdetalleHeader As DataTable = mBAL.GetTableSchemaG(BOOK_Comercio_Exterior_Mercancia, BookColumns.Folio_fiscal)
            Dim mercanciaDescripcionHeader As DataTable = mBAL.GetTableSchemaG(BOOK_MercanciaDescripcionEspecifica, BookColumns.Folio_fiscal)

            ' The order-number addenda book exists only when _isInitialized is True. The same flag
            ' gates its registration and its counter reset, so a Nothing table is never added to
            ' the book list.
            Dim ReciboNom12Adenda As DataTable = Nothing
            If _isInitialized Then
                ReciboNom12Adenda = mBAL.GetTableSchemaG(BOOK_NominaAdenda, BookColumns.Folio_fiscal)
            End If

            Dim ComplementoValesDeDespensaHeader As DataTable = mBAL.GetTableSchemaG(BOOK_ValesDeDespensa, BookColumns.Folio_fiscal)
            ' Uses the same schema name as the header table but is keyed on Folio_fiscal_DET. It
            ' is registered under BOOK_ValesDeDespensaDet.
            Dim ComplementoValesDeDespensaDetail As DataTable = mBAL.GetTableSchemaG(BOOK_ValesDeDespensa, BookColumns.Folio_fiscal_DET)

#End Region

            Dim emptyTable As New DataTable
            Dim emptyRows As New DataTable
            emptyRows.Columns.Add(ColumnsHeaderIoXML.Archivo)
            emptyRows.Columns.Add(ColumnsHeaderIoXML.Folio_Fiscal_UUID)

            ' A null or empty path skips the whole body. No log entry is written and no message is
            ' shown.
            If Not String.IsNullOrEmpty(filePath) Then
                ' IIf evaluates both branches and returns Object. The checkbox text reaches
                ' AddXmlFileRow as the order description only when applyFilter is True; otherwise
                ' an empty string is passed.
                Dim descriptionOrden As String = IIf(applyFilter, chbNumOrden.Text, String.Empty)
                Dim logFilter As String = IIf(applyFilter, chbNoEdit.Text, String.Empty)
                Dim generalConfigInf As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().GetGeneralConfig
                Dim detailTrasladoM As New CLS_gTrasladosInfo
                Dim detailRetencionesM As New CLS_gRetencionesInfo

                Dim initialRowIndex As Integer = 1

                ' The builder that owns every in-memory book and all the Id counters. Its
                ' IsMisatix flag follows _isInitialized, the same flag that decides whether the
                ' addenda book is used.
                Dim bll As New CLS_gMaestraDAL With {.IsMisatix = _isInitialized}
                ' Books are later looked up with List.Find, which returns the first book whose
                ' name matches. If a name were registered twice, the second table would be
                ' unreachable by name.
                bll.BooksList = New List(Of CLS_gMaestraDAL.GuardataBooks)
                bll.BooksList.Add(bll.AddDTToProcessG(headerTable, maestraDAL.BookName))
                bll.BooksList.Add(bll.AddDTToProcessG(detailTable, CStr(comprobanteDAL.BookName)))
                bll.BooksList.Add(bll.AddDTToProcessG(DocumentosDetail, CStr(comprobanteDAL.BookDetailName)))
                bll.BooksList.Add(bll.AddDTToProcessG(ImpuestosTrasladadosHeader, BOOK_ImpuestosTrasladados))
                bll.BooksList.Add(bll.AddDTToProcessG(ImpuestosTrasladadosDetail, BOOK_ImpuestosTrasladados_DET))
                bll.BooksList.Add(bll.AddDTToProcessG(ImpuestosRetenidosHeader, BOOK_ImpuestosRetenidos))
                bll.BooksList.Add(bll.AddDTToProcessG(ImpuestosRetenidosDetail, BOOK_ImpuestosRetenidos_det))
                bll.BooksList.Add(bll.AddDTToProcessG(publisherHeaderTable, BOOK_Publisher32))
                bll.BooksList.Add(bll.AddDTToProcessG(publisherDetailTable, BOOK_PublisherDetailName32))
                bll.BooksList.Add(bll.AddDTToProcessG(PagosHeader, BOOK_PLPagos))
                bll.BooksList.Add(bll.AddDTToProcessG(ReciboHeader, BOOK_Recibo))
                bll.BooksList.Add(bll.AddDTToProcessG(bitacoraHeader, BOOK_Bitacora))
                bll.BooksList.Add(bll.AddDTToProcessG(comercioexHeader, BOOK_ComercioExterior))
                bll.BooksList.Add(bll.AddDTToProcessG(comercioexdetalleHeader, BOOK_Comercio_Exterior_Mercancia))
                bll.BooksList.Add(bll.AddDTToProcessG(mercanciaDescripcionHeader, BOOK_MercanciaDescripcionEspecifica))
                If _isInitialized Then bll.BooksList.Add(bll.AddDTToProcessG(ReciboNom12Adenda, BOOK_NominaAdenda))
                bll.BooksList.Add(bll.AddDTToProcessG(ComplementoValesDeDespensaHeader, BOOK_ValesDeDespensa))
                bll.BooksList.Add(bll.AddDTToProcessG(ComplementoValesDeDespensaDetail, BOOK_ValesDeDespensaDet))

                ' All counters start at zero, so the first row of each book gets key 0. Later code
                ' reads Rows(IdMaestra - 1) and Rows(IdComprobante - 1) as the newest rows, which
                ' relies on each counter matching its book's row count.
                bll.IdMaestra = 0
                bll.IdComprobante = 0
                bll.IdImpuestoTras = 0
                bll.IdImpuestoRet = 0
                bll.IdPago = 0
                bll.IdPagoDocto = 0
                bll.IdPagoImpuesto = 0
                bll.IdPagoRet = 0
                bll.IdPagoTras = 0
                bll.IdRecibo = 0
                bll.IdBitacora = 0
                bll.IdComercioExterior = 0
                bll.IdComercioExteriorMercancia = 0
                bll.IdMercanciaDescripcionEspecifica = 0
                If _isInitialized Then bll.IdAddendanumOrden = 0
                bll.IdValesDeDespensa = 0
                bll.IdValesDeDespensaDET = 0

                ' Stays empty unless the inner Catch fills it. The Finally block uses its
                ' emptiness to decide whether to link the log and mark the result as OK.
                Dim errorDetail As String = String.Empty

                Dim ioXML32BAL As New CLS_IoXMLBAL With {
                    .FacturakInfo = cp_Info
                }

                ' The returned row carries the values the rest of the method reads: UUID, Version,
                ' Folio, Serie, Origen, file names and the XML complement. It also holds
                ' Resultado, which ends up as the log message.
                Dim errorRowBitacora As DataRow = AddXmlFileRow(generalConfigInf, filePath, descriptionOrden, bitacoraInfo)
                ' A non-empty Resultado means the file was rejected while its row was built. The
                ' exception goes to the outer Catch, which shows it, so such a file gets no
                ' log entry and no insert.
                If Not String.IsNullOrEmpty(errorRowBitacora(ColumnsHeaderIoXML.Resultado).ToString) Then
                    Throw New Exception(errorRowBitacora(ColumnsHeaderIoXML.Resultado).ToString)
                End If

                Try
                    ' Shows "Archivo 1 de 1" on every call, because this method handles exactly
                    ' one file.
                    SetWaitFormDescription(String.Format("Archivo {0} de {1}", initialRowIndex, 1))

                    'Carga de Datos de Entrada
                    xmlPath = filePath
                    ' Compares the trimmed UUID against stored comprobantes. On a match, Resultado
                    ' and the state are set and an exception is thrown. The inner Catch then
                    ' overwrites Resultado with the truncated exception text, so the log carries
                    ' the CFDiError message.
                    If mBAL.ExistComprobante(errorRowBitacora(ColumnsHeaderIoXML.Folio_Fiscal_UUID).ToString.Trim) Then
                        errorRowBitacora(ColumnsHeaderIoXML.Resultado) = String.Format(MessageResultsStructures.ComprobanteExistente, errorRowBitacora(BookColumns.Folio), errorRowBitacora(BookColumns.Serie))
                        errorRowBitacora(ColumnsHeaderIoXML.ValidationState) = ValidationState.Rechazado
                        Throw New Exception(CFDiError.ComprobanteDuplicadoDBase)
                    Else
                        ' A file that fails validation reaches the throw in the Else branch. It is
                        ' logged with the text "XML no válido" and is never inserted.
                        If ioXML32BAL.IsValid(xmlPath) Then
                            ' Resultado moves from Valido to EnProceso here, and the Finally block
                            ' sets it to OK on success. Any exception replaces it with the error
                            ' text.
                            errorRowBitacora(ColumnsHeaderIoXML.Resultado) = MessageResultsStructures.Valido
                            Dim eFacturacfdp33 As New cfdv3_3.Comprobante
                            Dim CFDKP32 As New cfdv3_2.Comprobante

                            Dim ioXMLReader As New CLS_IoXMLBAL
                            ' The comprobante object must be built from this XML before
                            ' eFacturakInfoLocal is replaced in either version branch. Reversing
                            ' that order would build it from an object that has no XML.
                            eFacturakInfoLocal.XML = ioXMLReader.ReadTextFile(xmlPath, Nothing)
                            Dim complemento As New CLS_gComprobanteInfo
                            complemento = CLS_IoXMLBAL.CreategComprobanteObject(Nothing, eFacturakInfoLocal, 0)

                            ' The version comes from the log row built by AddXmlFileRow, not from
                            ' a second read of the file. Only an exact match with V33 takes the
                            ' 3.3 path.
                            Dim Cfdversion As String = errorRowBitacora(BookColumns.Version)
                            errorRowBitacora(ColumnsHeaderIoXML.Resultado) = MessageResultsStructures.EnProceso

                            ' Any version other than V33 is parsed, and built below, as 3.2.
                            If Cfdversion = cfdConstants.V33 Then
                                ' The 3.3 branch enriches the comprobante through the instance
                                ' method CreategComprobanteObject3_3. The 3.2 branch uses the
                                ' shared overload instead.
                                eFacturacfdp33 = cfdv3_3.Comprobante.LoadFromFile(xmlPath)
                                eFacturakInfoLocal = CLS_IoXMLBAL.CreategMaestraObject(errorRowBitacora)
                                complemento = ioXMLReader.CreategComprobanteObject3_3(complemento, eFacturacfdp33, xmlPath)

                                uuid = eFacturakInfoLocal.uuid
                                ' Without _isInitialized, the builder receives the new, empty
                                ' addenda object declared at the top of the method.
                                If _isInitialized Then addendaInfo = ReadOrderNumber(eFacturakInfoLocal, addendaInfo)
                                valesInfo = ParseFoodVouchers(eFacturakInfoLocal)
                            Else
                                CFDKP32 = cfdv3_2.Comprobante.LoadFromFile(xmlPath)
                                eFacturakInfoLocal = CLS_IoXMLBAL.CreategMaestraObject(errorRowBitacora)
                                ' The ISH tax is applied only on the 3.2 path.
                                ioXML32BAL.SetImpuestoISH(eFacturakInfoLocal, CFDKP32)
                                complemento = CLS_IoXMLBAL.CreategComprobanteObject(complemento, CFDKP32, xmlPath)

                                uuid = eFacturakInfoLocal.uuid
                                If _isInitialized Then addendaInfo = ReadOrderNumber(eFacturakInfoLocal, addendaInfo)
                                valesInfo = ParseFoodVouchers(eFacturakInfoLocal)
                            End If

                            ' VB's If operator evaluates only the chosen branch. The Comprobante
                            ' of the other version stays a new, empty instance and is never read.
                            Dim detalleImpuestoTraslacion As List(Of CLS_gTrasladosInfo) = If(Cfdversion = cfdConstants.V33, maestraDAL.GetImpuestosTrasladados33G(eFacturacfdp33), maestraDAL.GetImpuestosTrasladados32G(CFDKP32))

                            Dim detalleImpuestoRetencion As List(Of CLS_gRetencionesInfo) = If(Cfdversion = cfdConstants.V33, maestraDAL.GetImpuestosRetenidos33G(eFacturacfdp33), maestraDAL.GetImpuestosRetenidos32G(CFDKP32))

                            ' Payments are read only for 3.3 documents; for 3.2, ListPago is
                            ' Nothing. The 3.3 branch calls ListPago.Count, so GetPagosG must
                            ' return a list, even an empty one.
                            Dim ListPago As List(Of CLS_Pago) = If(Cfdversion = cfdConstants.V33, maestraDAL.GetPagosG(xmlPath), Nothing)

                            If Cfdversion <> cfdConstants.V33 Then
                                ' A 3.2 document is built once, with its taxes, addenda and
                                ' vouchers. A non-empty error string aborts the file through the
                                ' inner Catch.
                                Dim _GlobalError As String = bll.BuildDataBooksG(eFacturakInfoLocal, complemento, detalleImpuestoTraslacion, detalleImpuestoRetencion, ListPago, _complementoComercioExteriorList, xmlPath, addendaInfo, valesInfo)
                                If Not String.IsNullOrEmpty(_GlobalError) Then
                                    Throw New Exception(_GlobalError)
                                End If
                            End If

                            If Cfdversion = cfdConstants.V33 Then

                                ' A 3.3 document with no payment complements is built once, the
                                ' same way as a 3.2 document.
                                If ListPago.Count = 0 Then

                                    Dim _GlobalError As String = bll.BuildDataBooksG(eFacturakInfoLocal, complemento, detalleImpuestoTraslacion, detalleImpuestoRetencion, ListPago, _complementoComercioExteriorList, xmlPath, addendaInfo, valesInfo)
                                    If Not String.IsNullOrEmpty(_GlobalError) Then
                                        Throw New Exception(_GlobalError)
                                    End If
                                Else
                                    ' Each payment becomes its own record. The first keeps the
                                    ' original UUID and later ones get an index suffix: three
                                    ' payments on ABC give ABC, ABC_1 and ABC_2. These builds pass
                                    ' an empty path and Nothing for addenda and vouchers.
                                    Dim originUuid As String = eFacturakInfoLocal.uuid
                                    For index As Integer = 0 To ListPago.Count - 1
                                        Dim paymentList As New List(Of CLS_Pago)
                                        paymentList.Add(ListPago.Item(index))
                                        If index > 0 Then
                                            ' The suffix is written to both objects and remains
                                            ' after the loop. With two or more payments, later
                                            ' steps that read eFacturakInfoLocal.uuid see the last
                                            ' suffix, while the uuid variable keeps the original.
                                            eFacturakInfoLocal.uuid = String.Format("{0}_{1}", originUuid, index.ToString)
                                            complemento.UUID = String.Format("{0}_{1}", originUuid, index.ToString)
                                        End If

                                        ' An error stops the loop. Rows built for earlier payments
                                        ' stay in memory but are never inserted, because the
                                        ' success marker is not reached.
                                        Dim _GlobalError As String = bll.BuildDataBooksG(eFacturakInfoLocal, complemento, detalleImpuestoTraslacion, detalleImpuestoRetencion, paymentList, _complementoComercioExteriorList, String.Empty, Nothing, Nothing)
                                        If Not String.IsNullOrEmpty(_GlobalError) Then
                                            Throw New Exception(_GlobalError)
                                        End If
                                    Next

                                End If
                            End If

                            Dim ReciboBAL As New CLS_ReciboBAL
                            Dim document As New cfdv3_2.Comprobante
                            Dim documentEntity As New NominaEntity

                            ' Payroll handling runs only for documents whose origin is
                            ' TipoOrigen.I. Other origins go straight to the success marker.
                            If eFacturakInfoLocal.Origen = TipoOrigen.I Then
                                ' Para los comprobantes en 3.3 se realiza mapeo de la información necesaria para 3.2
                                If Cfdversion = cfdConstants.V33 Then
                                    document.Complemento = New cfdv3_2.ComprobanteComplemento
                                    document.Complemento.Any = eFacturacfdp33.Complemento.Any
                                    document.Emisor = New cfdv3_2.ComprobanteEmisor
                                    document.Emisor.rfc = eFacturacfdp33.Emisor.Rfc
                                    document.Emisor.nombre = eFacturacfdp33.Emisor.Nombre
                                    document.Receptor = New cfdv3_2.ComprobanteReceptor
                                    document.Receptor.rfc = eFacturacfdp33.Receptor.Rfc
                                    document.Receptor.nombre = eFacturacfdp33.Receptor.Nombre
                                    document.Receptor.Domicilio = New cfdv3_2.t_Ubicacion
                                    document.Receptor.Domicilio.calle = String.Empty
                                    document.Receptor.Domicilio.noExterior = String.Empty
                                    document.Receptor.Domicilio.noInterior = String.Empty
                                    document.Receptor.Domicilio.referencia = String.Empty
                                    document.Receptor.Domicilio.colonia = String.Empty
                                    document.Receptor.Domicilio.localidad = String.Empty
                                    document.Receptor.Domicilio.municipio = String.Empty
                                    document.Receptor.Domicilio.estado = String.Empty
                                    document.Receptor.Domicilio.pais = String.Empty
                                    document.Receptor.Domicilio.codigoPostal = String.Empty
                                    document.serie = eFacturacfdp33.Serie
                                    document.folio = eFacturacfdp33.Folio
                                    document.Moneda = eFacturacfdp33.Moneda
                                    document.TipoCambio = eFacturacfdp33.TipoCambio.ToString
                                    document.metodoDePago = eFacturacfdp33.MetodoPago
                                    document.condicionesDePago = eFacturacfdp33.CondicionesDePago
                                    document.formaDePago = eFacturacfdp33.FormaPago
                                    document.subTotal = eFacturacfdp33.SubTotal
                                    document.total = eFacturacfdp33.Total
                                    document.Conceptos = New List(Of cfdv3_2.ComprobanteConcepto)
                                    ' Each 3.3 concept is copied, with ClaveUnidad going into
                                    ' unidad. The document needs at least one concept, because the
                                    ' first concept's description is indexed later. A document
                                    ' with none throws, and the file is treated as a failure.
                                    For Each concepto As cfdv3_3.ComprobanteConcepto In eFacturacfdp33.Conceptos
                                        Dim newConcepto As cfdv3_2.ComprobanteConcepto = New cfdv3_2.ComprobanteConcepto
                                        newConcepto.cantidad = concepto.Cantidad
                                        newConcepto.descripcion = concepto.Descripcion
                                        newConcepto.importe = concepto.Importe
                                        newConcepto.noIdentificacion = concepto.NoIdentificacion
                                        newConcepto.unidad = concepto.ClaveUnidad
                                        newConcepto.valorUnitario = concepto.ValorUnitario
                                        document.Conceptos.Add(newConcepto)
                                    Next
                                    document.Conceptos(0).descripcion = eFacturacfdp33.Conceptos(0).Descripcion
                                Else
                                    ' For 3.2, the parsed document is passed as is, with no field
                                    ' mapping.
                                    document = CFDKP32
                                End If
                                Dim DsetInfo As New DataSet
                                ' DTD processing is ignored and no resolver is set, so external
                                ' references are not loaded while the file is read into the
                                ' DataSet. ReadXml infers tables from the element names.
                                Using nominaReader As XmlReader = XmlReader.Create(xmlPath, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing})
                                    DsetInfo.ReadXml(nominaReader)
                                End Using
                                Dim booksListGeneric As New List(Of CLS_BookDataset)
                                ' Payroll runs only when a table named NominaEntity exists, has at
                                ' least one row and has a Version column. Otherwise the book list
                                ' stays empty and no receipt rows are added.
                                If DsetInfo IsNot Nothing AndAlso DsetInfo.Tables.Contains(cfdConstants.NominaEntity) AndAlso DsetInfo.Tables(cfdConstants.NominaEntity).Rows.Count > 0 AndAlso DsetInfo.Tables(cfdConstants.NominaEntity).Columns.Contains(BookColumns.Version) Then
                                    ' Payroll version V12, read from the first row, may yield
                                    ' several books. Any other version yields exactly one.
                                    If DsetInfo.Tables(cfdConstants.NominaEntity).Rows(0)(BookColumns.Version).ToString = cfdConstants.V12 Then
                                        booksListGeneric = ReciboBAL.GetNomina12BookDataSet_List(xmlPath, document, eFacturakInfoLocal.uuid)
                                    Else
                                        Dim booksGeneric As CLS_BookDataset = ReciboBAL.GetNominaBookDataSet(xmlPath, document, eFacturakInfoLocal.uuid)
                                        booksListGeneric.Add(booksGeneric)
                                    End If
                                End If
                                If booksListGeneric.Count > 0 Then
                                    ' Book 0 attaches to the maestra and comprobante rows already
                                    ' built. Each later book gets its own copied pair further
                                    ' down.
                                    Dim index As Integer = 0
                                    For Each book As CLS_BookDataset In booksListGeneric
                                        ' The alias is taken from the first header row of the
                                        ' book, or an empty string when that row has none.
                                        Dim ComprobanteNominaNomina As String = If(Not String.IsNullOrEmpty(book.HeaderTable.Rows(0).Item(BookColumns.Alias).ToString),
                                                                                book.HeaderTable.Rows(0).Item(BookColumns.Alias).ToString, String.Empty)

                                        If index > 0 Then
                                            ' For books after the first, the prefix-free UUID
                                            ' inside the alias gets the book index appended. For
                                            ' example, an alias containing XYZ on book 2 becomes
                                            ' XYZ_2. An alias without that text is left unchanged.
                                            ComprobanteNominaNomina = ComprobanteNominaNomina.Replace(eFacturakInfoLocal.uuid.Replace(FoliosUuid.FPREFIX, String.Empty),
                                                                                                    String.Format("{0}_{1}", eFacturakInfoLocal.uuid.Replace(FoliosUuid.FPREFIX, String.Empty), index.ToString))
                                        End If

                                        ' FechaPago is reformatted as yyyy-MM-dd.
                                        ' Convert.ToDateTime parses strings using the current
                                        ' culture, so an unparsable value throws and fails the
                                        ' file.
                                        Dim fechaPagoComplemento As String = If(String.IsNullOrEmpty(book.HeaderTable.Rows(0).Item(BookColumns.FechaPago).ToString),
                                                                                String.Empty, Convert.ToDateTime(book.HeaderTable.Rows(0).Item(BookColumns.FechaPago)).ToString("yyyy-MM-dd"))

                                        Dim FechaReciboNom As String = If(Not String.IsNullOrEmpty(book.HeaderTable.Rows(0).Item(BookColumns.Fecha).ToString),
                                                                          book.HeaderTable.Rows(0).Item(BookColumns.Fecha).ToString, String.Empty)

                                        For Each publisherRow As DataRow In book.HeaderTable.Rows
                                            ' One receipt row is created per header row of the
                                            ' book. Its key comes from IdRecibo, which is
                                            ' incremented after each add, so keys run on across
                                            ' books.
                                            Dim newHeader As DataRow = ReciboHeader.NewRow
                                            newHeader.Item(Column.ioXMLPK) = bll.IdRecibo
                                            newHeader.Item(Column.Usuario_reg) = 0
                                            newHeader.Item(Column.Fecha_reg) = DateTime.Now.ToString("yyyy-MM-dd")
                                            newHeader.Item(Column.Iniciales_reg) = [GLOBAL].gUsuario.Iniciales
                                            newHeader.Item(Column.Importado_de) = 0
                                            newHeader.Item(Column.IoXML) = 0
                                            newHeader.Item(Column.IoXML_vigente) = 1
                                            newHeader.Item(BookColumns.Alias) = ComprobanteNominaNomina
                                            newHeader.Item(Column.ioXMLFK_previo) = 0
                                            ' Book 0 links to IdComprobante - 1, the comprobante
                                            ' row built by BuildDataBooksG. Later books link to
                                            ' IdComprobante, the slot their copy takes further
                                            ' down. With one built comprobante, book 0 links to 0,
                                            ' book 1 to 1 and book 2 to 2.
                                            newHeader.Item(Column.ioXMLFK) = bll.IdComprobante - If(index = 0, 1, 0)

                                            ' Each column is copied only when the book's header
                                            ' table has it; otherwise DBNull is stored. Books with
                                            ' different payroll schemas therefore fill the same
                                            ' receipt layout.
                                            newHeader.Item(BookColumns.Descripcion) = If(publisherRow.Table.Columns.Contains(BookColumns.Descripcion), publisherRow(BookColumns.Descripcion), DBNull.Value)
                                            newHeader.Item(BookColumns.TipoRelacion) = If(publisherRow.Table.Columns.Contains(BookColumns.TipoRelacion), publisherRow(BookColumns.TipoRelacion), DBNull.Value)
                                            newHeader.Item(BookColumns.FolioFiscalRelacionado) = If(publisherRow.Table.Columns.Contains(BookColumns.FolioFiscalRelacionado), publisherRow(BookColumns.FolioFiscalRelacionado), DBNull.Value)
                                            newHeader.Item(BookColumns.Observaciones) = If(publisherRow.Table.Columns.Contains(BookColumns.Observaciones), publisherRow(BookColumns.Observaciones), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorRfc) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorRfc), publisherRow(BookColumns.ReceptorRfc), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorNumRegIdTrib) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorNumRegIdTrib), publisherRow(BookColumns.ReceptorNumRegIdTrib), DBNull.Value)
                                            newHeader.Item(BookColumns.UsoCFDI) = If(publisherRow.Table.Columns.Contains(BookColumns.UsoCFDI), publisherRow(BookColumns.UsoCFDI), DBNull.Value)
                                            newHeader.Item(BookColumns.Version) = If(publisherRow.Table.Columns.Contains(BookColumns.Version), publisherRow(BookColumns.Version), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorNombre) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorNombre), publisherRow(BookColumns.ReceptorNombre), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorResidenciaFiscal) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorResidenciaFiscal), publisherRow(BookColumns.ReceptorResidenciaFiscal), DBNull.Value)
                                            newHeader.Item(BookColumns.DomicilioFiscalReceptor) = If(publisherRow.Table.Columns.Contains(BookColumns.DomicilioFiscalReceptor), publisherRow(BookColumns.DomicilioFiscalReceptor), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorAddendaIdReceptor) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorAddendaIdReceptor), publisherRow(BookColumns.ReceptorAddendaIdReceptor), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioCalle) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioCalle), publisherRow(BookColumns.ReceptorDomicilioCalle), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioMunicipio) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioMunicipio), publisherRow(BookColumns.ReceptorDomicilioMunicipio), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioPais) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioPais), publisherRow(BookColumns.ReceptorDomicilioPais), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioNumExterior) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioNumExterior), publisherRow(BookColumns.ReceptorDomicilioNumExterior), DBNull.Value)
                                            newHeader.Item(BookColumns.Serie) = If(publisherRow.Table.Columns.Contains(BookColumns.Serie), publisherRow(BookColumns.Serie), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioNumInterior) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioNumInterior), publisherRow(BookColumns.ReceptorDomicilioNumInterior), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioColonia) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioColonia), publisherRow(BookColumns.ReceptorDomicilioColonia), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioLocalidad) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioLocalidad), publisherRow(BookColumns.ReceptorDomicilioLocalidad), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioReferencia) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioReferencia), publisherRow(BookColumns.ReceptorDomicilioReferencia), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioEstado) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioEstado), publisherRow(BookColumns.ReceptorDomicilioEstado), DBNull.Value)
                                            newHeader.Item(BookColumns.ReceptorDomicilioCp) = If(publisherRow.Table.Columns.Contains(BookColumns.ReceptorDomicilioCp), publisherRow(BookColumns.ReceptorDomicilioCp), DBNull.Value)
                                            newHeader.Item(BookColumns.FechaTimbrado) = If(publisherRow.Table.Columns.Contains(BookColumns.FechaTimbrado), publisherRow(BookColumns.FechaTimbrado), DBNull.Value)
                                            newHeader.Item(BookColumns.Folio) = If(publisherRow.Table.Columns.Contains(BookColumns.Folio), publisherRow(BookColumns.Folio), DBNull.Value)
                                            newHeader.Item(BookColumns.FechaCancelacion) = If(publisherRow.Table.Columns.Contains(BookColumns.FechaCancelacion), publisherRow(BookColumns.FechaCancelacion), DBNull.Value)
                                            newHeader.Item(BookColumns.RegimenFiscal) = If(publisherRow.Table.Columns.Contains(BookColumns.RegimenFiscal), publisherRow(BookColumns.RegimenFiscal), DBNull.Value)
                                            newHeader.Item(BookColumns.NumRegIdTrib) = If(publisherRow.Table.Columns.Contains(BookColumns.NumRegIdTrib), publisherRow(BookColumns.NumRegIdTrib), DBNull.Value)
                                            newHeader.Item(BookColumns.SerieEmisor) = If(publisherRow.Table.Columns.Contains(BookColumns.SerieEmisor), publisherRow(BookColumns.SerieEmisor), DBNull.Value)
                                            newHeader.Item(BookColumns.Rfc) = If(publisherRow.Table.Columns.Contains(BookColumns.Rfc), publisherRow(BookColumns.Rfc), DBNull.Value)
                                            newHeader.Item(BookColumns.FolioEmisor) = If(publisherRow.Table.Columns.Contains(BookColumns.FolioEmisor), publisherRow(BookColumns.FolioEmisor), DBNull.Value)
                                            newHeader.Item(BookColumns.Nombre_emisor) = If(publisherRow.Table.Columns.Contains(BookColumns.Nombre_emisor), publisherRow(BookColumns.Nombre_emisor), DBNull.Value)
                                            newHeader.Item(BookColumns.Fecha) = If(publisherRow.Table.Columns.Contains(BookColumns.Fecha), publisherRow(BookColumns.Fecha), DBNull.Value)
                                            newHeader.Item(BookColumns.Calle) = If(publisherRow.Table.Columns.Contains(BookColumns.Calle), publisherRow(BookColumns.Calle), DBNull.Value)
                                            newHeader.Item(BookColumns.NumExterior) = If(publisherRow.Table.Columns.Contains(BookColumns.NumExterior), publisherRow(BookColumns.NumExterior), DBNull.Value)
                                            newHeader.Item(BookColumns.NumInterior) = If(publisherRow.Table.Columns.Contains(BookColumns.NumInterior), publisherRow(BookColumns.NumInterior), DBNull.Value)
                                            newHeader.Item(BookColumns.Colonia) = If(publisherRow.Table.Columns.Contains(BookColumns.Colonia), publisherRow(BookColumns.Colonia), DBNull.Value)
                                            newHeader.Item(BookColumns.Localidad) = If(publisherRow.Table.Columns.Contains(BookColumns.Localidad), publisherRow(BookColumns.Localidad), DBNull.Value)
                                            newHeader.Item(BookColumns.Referencia) = If(publisherRow.Table.Columns.Contains(BookColumns.Referencia), publisherRow(BookColumns.Referencia), DBNull.Value)
                                            newHeader.Item(BookColumns.Municipio) = If(publisherRow.Table.Columns.Contains(BookColumns.Municipio), publisherRow(BookColumns.Municipio), DBNull.Value)
                                            newHeader.Item(BookColumns.Estado) = If(publisherRow.Table.Columns.Contains(BookColumns.Estado), publisherRow(BookColumns.Estado), DBNull.Value)
                                            newHeader.Item(BookColumns.Pais) = If(publisherRow.Table.Columns.Contains(BookColumns.Pais), publisherRow(BookColumns.Pais), DBNull.Value)
                                            newHeader.Item(BookColumns.CodigoPostal) = If(publisherRow.Table.Columns.Contains(BookColumns.CodigoPostal), publisherRow(BookColumns.CodigoPostal), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_calle) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_calle), publisherRow(BookColumns.Expedido_calle), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_noExterior) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_noExterior), publisherRow(BookColumns.Expedido_noExterior), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_noInterior) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_noInterior), publisherRow(BookColumns.Expedido_noInterior), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_colonia) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_colonia), publisherRow(BookColumns.Expedido_colonia), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_localidad) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_localidad), publisherRow(BookColumns.Expedido_localidad), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_municipio) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_municipio), publisherRow(BookColumns.Expedido_municipio), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_estado) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_estado), publisherRow(BookColumns.Expedido_estado), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_pais) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_pais), publisherRow(BookColumns.Expedido_pais), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_codigoPostal) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_codigoPostal), publisherRow(BookColumns.Expedido_codigoPostal), DBNull.Value)
                                            newHeader.Item(BookColumns.Expedido_localidaddescripcion) = If(publisherRow.Table.Columns.Contains(BookColumns.Expedido_localidaddescripcion), publisherRow(BookColumns.Expedido_localidaddescripcion), DBNull.Value)
                                            newHeader.Item(BookColumns.Total) = If(publisherRow.Table.Columns.Contains(BookColumns.Total), publisherRow(BookColumns.Total), DBNull.Value)
                                            newHeader.Item(BookColumns.TipoCambio) = If(publisherRow.Table.Columns.Contains(BookColumns.TipoCambio), publisherRow(BookColumns.TipoCambio), DBNull.Value)
                                            newHeader.Item(BookColumns.Moneda) = If(publisherRow.Table.Columns.Contains(BookColumns.Moneda), publisherRow(BookColumns.Moneda), DBNull.Value)
                                            newHeader.Item(BookColumns.FechaPago) = If(publisherRow.Table.Columns.Contains(BookColumns.FechaPago), publisherRow(BookColumns.FechaPago), DBNull.Value)
                                            newHeader.Item(BookColumns.BaseImportDate) = If(publisherRow.Table.Columns.Contains(BookColumns.BaseImportDate), publisherRow(BookColumns.BaseImportDate), DBNull.Value)

                                            ' DBNull.ToString gives an empty string, so a missing
                                            ' import date is left as null. A present one is
                                            ' normalized to yyyy-MM-dd.
                                            If Not String.IsNullOrEmpty(newHeader.Item(BookColumns.BaseImportDate).ToString) Then
                                                newHeader.Item(BookColumns.BaseImportDate) = Convert.ToDateTime(publisherRow(BookColumns.BaseImportDate)).ToString("yyyy-MM-dd")
                                            End If

                                            ' The payroll totals and line fields follow the same
                                            ' rule: copy when the column exists, otherwise store
                                            ' DBNull.
                                            newHeader.Item(BookColumns.tipoNomina_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tipoNomina_Nomina), publisherRow(BookColumns.tipoNomina_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.tipoNomina_fechaPago_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tipoNomina_fechaPago_Nomina), publisherRow(BookColumns.tipoNomina_fechaPago_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.tipoNomina_fechaInicialPago_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tipoNomina_fechaInicialPago_Nomina), publisherRow(BookColumns.tipoNomina_fechaInicialPago_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.tipoNomina_fechaFinalPago_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tipoNomina_fechaFinalPago_Nomina), publisherRow(BookColumns.tipoNomina_fechaFinalPago_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.numDiasPagados_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.numDiasPagados_Nomina), publisherRow(BookColumns.numDiasPagados_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.tOTALPERCEPCIONES_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tOTALPERCEPCIONES_Nomina), publisherRow(BookColumns.tOTALPERCEPCIONES_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.totalSueldos) = If(publisherRow.Table.Columns.Contains(BookColumns.totalSueldos), publisherRow(BookColumns.totalSueldos), DBNull.Value)
                                            newHeader.Item(BookColumns.totalSeparacionIndemnizacion) = If(publisherRow.Table.Columns.Contains(BookColumns.totalSeparacionIndemnizacion), publisherRow(BookColumns.totalSeparacionIndemnizacion), DBNull.Value)
                                            newHeader.Item(BookColumns.totalJubilacionPensionRetiro) = If(publisherRow.Table.Columns.Contains(BookColumns.totalJubilacionPensionRetiro), publisherRow(BookColumns.totalJubilacionPensionRetiro), DBNull.Value)
                                            newHeader.Item(BookColumns.totalGravado) = If(publisherRow.Table.Columns.Contains(BookColumns.totalGravado), publisherRow(BookColumns.totalGravado), DBNull.Value)
                                            newHeader.Item(BookColumns.totalExento) = If(publisherRow.Table.Columns.Contains(BookColumns.totalExento), publisherRow(BookColumns.totalExento), DBNull.Value)
                                            newHeader.Item(BookColumns.tOTALDEDUCCIONES_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tOTALDEDUCCIONES_Nomina), publisherRow(BookColumns.tOTALDEDUCCIONES_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.totalImpuestosRetenidos) = If(publisherRow.Table.Columns.Contains(BookColumns.totalImpuestosRetenidos), publisherRow(BookColumns.totalImpuestosRetenidos), DBNull.Value)
                                            newHeader.Item(BookColumns.tOTALOTROSPAGOS_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tOTALOTROSPAGOS_Nomina), publisherRow(BookColumns.tOTALOTROSPAGOS_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.nominaPercepcionesTotalGravado_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.nominaPercepcionesTotalGravado_Nomina), publisherRow(BookColumns.nominaPercepcionesTotalGravado_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.nominaPercepcionesTotalExento_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.nominaPercepcionesTotalExento_Nomina), publisherRow(BookColumns.nominaPercepcionesTotalExento_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.nominaDeduccionesTotalOtrasDeducciones_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.nominaDeduccionesTotalOtrasDeducciones_Nomina), publisherRow(BookColumns.nominaDeduccionesTotalOtrasDeducciones_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.nominaDeduccionesTotalImpuestosRetenidos_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.nominaDeduccionesTotalImpuestosRetenidos_Nomina), publisherRow(BookColumns.nominaDeduccionesTotalImpuestosRetenidos_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.percepcionesPercepcionTipoPercepcion_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.percepcionesPercepcionTipoPercepcion_Nomina), publisherRow(BookColumns.percepcionesPercepcionTipoPercepcion_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.percepcionesPercepcionClave_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.percepcionesPercepcionClave_Nomina), publisherRow(BookColumns.percepcionesPercepcionClave_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.percepcionesPercepcionConcepto_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.percepcionesPercepcionConcepto_Nomina), publisherRow(BookColumns.percepcionesPercepcionConcepto_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.percepcionesPercepcionImporteGravado_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.percepcionesPercepcionImporteGravado_Nomina), publisherRow(BookColumns.percepcionesPercepcionImporteGravado_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.percepcionesPercepcionImporteExento_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.percepcionesPercepcionImporteExento_Nomina), publisherRow(BookColumns.percepcionesPercepcionImporteExento_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.deduccionesDeduccionTipoDeduccion_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.deduccionesDeduccionTipoDeduccion_Nomina), publisherRow(BookColumns.deduccionesDeduccionTipoDeduccion_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.deduccionesDeduccionClave_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.deduccionesDeduccionClave_Nomina), publisherRow(BookColumns.deduccionesDeduccionClave_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.deduccionesDeduccionConcepto_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.deduccionesDeduccionConcepto_Nomina), publisherRow(BookColumns.deduccionesDeduccionConcepto_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.deduccionesDeduccionImporte_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.deduccionesDeduccionImporte_Nomina), publisherRow(BookColumns.deduccionesDeduccionImporte_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.otroPagoTipoOtroPago_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.otroPagoTipoOtroPago_Nomina), publisherRow(BookColumns.otroPagoTipoOtroPago_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.otroPagOclave_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.otroPagOclave_Nomina), publisherRow(BookColumns.otroPagOclave_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.otroPagoConcepto_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.otroPagoConcepto_Nomina), publisherRow(BookColumns.otroPagoConcepto_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.otroPagoImporte_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.otroPagoImporte_Nomina), publisherRow(BookColumns.otroPagoImporte_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.jubApuntadoEmpleado_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.jubApuntadoEmpleado_Nomina), publisherRow(BookColumns.jubApuntadoEmpleado_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.jubApuntadoTotal_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.jubApuntadoTotal_Nomina), publisherRow(BookColumns.jubApuntadoTotal_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.jubIngresoAcumulable_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.jubIngresoAcumulable_Nomina), publisherRow(BookColumns.jubIngresoAcumulable_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.jubIngresoNoAcumulable_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.jubIngresoNoAcumulable_Nomina), publisherRow(BookColumns.jubIngresoNoAcumulable_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.septotalPagado_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.septotalPagado_Nomina), publisherRow(BookColumns.septotalPagado_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.sepnumaniosservicio_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.sepnumaniosservicio_Nomina), publisherRow(BookColumns.sepnumaniosservicio_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.sepultimoSueldoMensOrd_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.sepultimoSueldoMensOrd_Nomina), publisherRow(BookColumns.sepultimoSueldoMensOrd_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.sepingresoAcumulable_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.sepingresoAcumulable_Nomina), publisherRow(BookColumns.sepingresoAcumulable_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.sepingresoNoAcumulable_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.sepingresoNoAcumulable_Nomina), publisherRow(BookColumns.sepingresoNoAcumulable_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.tipoNomina_fechaInicioRelLaboral_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.tipoNomina_fechaInicioRelLaboral_Nomina), publisherRow(BookColumns.tipoNomina_fechaInicioRelLaboral_Nomina), DBNull.Value)
                                            newHeader.Item(BookColumns.conRegistroPatronal_Nomina) = If(publisherRow.Table.Columns.Contains(BookColumns.conRegistroPatronal_Nomina), publisherRow(BookColumns.conRegistroPatronal_Nomina), DBNull.Value)

                                            ReciboHeader.Rows.Add(newHeader)
                                            bll.IdRecibo += 1
                                        Next
                                        If index > 0 Then
                                            ' A later book gets a new maestra row from
                                            ' AddGenericRowG with IdMaestra - 1. The counter is
                                            ' then incremented, so IdMaestra - 1 points at this
                                            ' copy for the updates that follow.
                                            Dim rowsMaestra As DataRowCollection = bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows
                                            rowsMaestra.Add(bll.AddGenericRowG(bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent, bll.IdMaestra - 1))
                                            bll.IdMaestra += 1
                                            ' A comprobante copy is added the same way.
                                            ' IdComprobante is incremented only after the detail
                                            ' rows are copied, because their links use the value
                                            ' before the increment.
                                            Dim rowsComprobante As DataRowCollection = bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookName).DataContent.Rows
                                            rowsComprobante.Add(bll.AddGenericRowG(bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookName).DataContent, bll.IdComprobante - 1))

                                            Dim rowsDets() As DataRow
                                            ' Select returns an array, so the detail copies added
                                            ' in the loop below are not picked up by it. Each copy
                                            ' keeps the other values and gets FKrecibo and ioXMLPK
                                            ' set to IdComprobante before the increment, which is
                                            ' the position of the comprobante row added just above.
                                            rowsDets = bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Select(String.Format("FKrecibo={0}", bll.IdComprobante - 1))

                                            For Each rowdetail As DataRow In rowsDets
                                                ' Every column of the matching detail row is copied
                                                ' by name into a new row of the same table.
                                                Dim newRowDetail As DataRow = bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.NewRow
                                                For Each detailColumn As DataColumn In bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Columns
                                                    newRowDetail(detailColumn.ColumnName) = rowdetail(detailColumn.ColumnName)
                                                Next
                                                bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Rows.Add(newRowDetail)
                                                ' The row just added is the last row of the detail
                                                ' table, the same object as newRowDetail. Its link
                                                ' changes are wrapped in BeginEdit and EndEdit.
                                                bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Rows(bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Rows.Count - 1).BeginEdit()
                                                newRowDetail.Item("FKrecibo") = bll.IdComprobante
                                                bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Rows(bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Rows.Count - 1).Item(Column.ioXMLPK) = bll.IdComprobante
                                                bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Rows(bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookDetailName).DataContent.Rows.Count - 1).EndEdit()
                                            Next
                                            bll.IdComprobante += 1
                                            ' After the increment, IdComprobante - 1 is the copy
                                            ' added above. It is linked to the new maestra row and
                                            ' given the suffixed UUID, for example ABC_1 for book
                                            ' 1 of ABC.
                                            bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookName).DataContent.Rows(bll.IdComprobante - 1).BeginEdit()
                                            bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookName).DataContent.Rows(bll.IdComprobante - 1).Item(Column.ioXMLFK_parent) = bll.IdMaestra - 1
                                            bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookName).DataContent.Rows(bll.IdComprobante - 1).Item(ColumnsHeaderIoXML.Folio_Fiscal_UUID) = String.Format("{0}_{1}", eFacturakInfoLocal.uuid, index.ToString)
                                            bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = cfdComprobante.BookName).DataContent.Rows(bll.IdComprobante - 1).EndEdit()
                                        End If
                                        ' For book 0 this updates the original maestra row; for
                                        ' later books it updates the copy. The description comes
                                        ' from the first concept of the mapped document.
                                        bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows(bll.IdMaestra - 1).BeginEdit()
                                        bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows(bll.IdMaestra - 1).Item(BookColumns.Alias) = ComprobanteNominaNomina
                                        bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows(bll.IdMaestra - 1).Item(BookColumns.Descripcion) = document.Conceptos(0).descripcion
                                        bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows(bll.IdMaestra - 1).Item(BookColumns.FechaPago) = fechaPagoComplemento
                                        bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows(bll.IdMaestra - 1).Item(BookColumns.Fecha) = FechaReciboNom
                                        ' Later maestra copies get the same suffixed UUID as their
                                        ' comprobante copy, which keeps each pair distinct.
                                        If index > 0 Then
                                            bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows(bll.IdMaestra - 1).Item(ColumnsHeaderIoXML.Folio_Fiscal_UUID) = String.Format("{0}_{1}", eFacturakInfoLocal.uuid, index.ToString)
                                        End If
                                        bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = bll.BookName).DataContent.Rows(bll.IdMaestra - 1).EndEdit()
                                        index += 1
                                    Next
                                End If
                            End If

                            ' Reached only when every build and payroll step succeeded. This entry
                            ' is what allows the insert to run.
                            notNeededBitacora.Add(uuid)

                            Dim additionalBAL As New CLS_AdditionalComponentsBAL
                            Try
                                ' This overload fills the form's own book datasets from the origin
                                ' and the path. Any exception here is discarded, so it neither
                                ' marks the file as failed nor blocks the insert.
                                additionalBAL.FillAdditionalBooks(eFacturakInfoLocal.Origen, xmlPath, _bookDatasetBooks, _bookDatasetAuthors, _bookDatasetPublishers, _bookDatasetCategories, _bookDatasetLanguages, _bookDatasetLinks)
                            Catch ex As Exception
                            End Try
                        Else
                            Throw New Exception("XML no válido")
                        End If
                    End If
                Catch ex As Exception
                    ' The message is cut to 100 characters and escaped. Storing it in errorDetail
                    ' is what marks the file as failed for the Finally block.
                    errorDetail = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 100, ""))
                    errorRowBitacora(ColumnsHeaderIoXML.Resultado) = errorDetail
                Finally
                    'Bitacora
                    Dim bitacoraRow As DataRow = bll.BooksList.Find(Function(guardataBook) guardataBook.BookName = BOOK_Bitacora).DataContent.NewRow

                    bitacoraRow.Item(Column.ioXMLPK) = bll.IdBitacora
                    ' The parent link and the OK result are set only when no error text was
                    ' recorded.
                    If String.IsNullOrEmpty(errorDetail) Then bitacoraRow.Item(Column.ioXMLFK_parent) = bll.IdMaestra - 1
                    If String.IsNullOrEmpty(errorDetail) Then errorRowBitacora(ColumnsHeaderIoXML.Resultado) = MessageResultsStructures.OK

                    If bitacoraInfo Is Nothing Then bitacoraInfo = New CLS_BitacoraInfo
                    ' Each log field falls back to a base CFD value when the row holds DBNull. IIf
                    ' evaluates both operands before choosing one.
                    bitacoraInfo.FileName = IIf(Not IsDBNull(errorRowBitacora(Column.FileName)), errorRowBitacora(Column.FileName), BaseCFDName)
                    bitacoraInfo.FechaImportacion = Now.Date
                    bitacoraInfo.XML = IIf(Not IsDBNull(errorRowBitacora(ColumnsHeaderIoXML.XMLComplemento)), errorRowBitacora(ColumnsHeaderIoXML.XMLComplemento), BaseCFDXml)
                    bitacoraInfo.FullFileName = IIf(Not IsDBNull(errorRowBitacora(ColumnsHeaderIoXML.FullFileName)), errorRowBitacora(ColumnsHeaderIoXML.FullFileName), BaseCFDName)
                    bitacoraInfo.Origen = IIf(Not IsDBNull(errorRowBitacora(ColumnsHeaderIoXML.Origen)), errorRowBitacora(ColumnsHeaderIoXML.Origen), BaseCFDOrig)
                    bitacoraInfo.FechaDeEvento = Now.Date
                    ' The message is OK on success, or the truncated error text on failure.
                    bitacoraInfo.Message = errorRowBitacora(ColumnsHeaderIoXML.Resultado)
                    bitacoraInfo.Usuario = [GLOBAL].gUsuario.Login
                    bitacoraInfo.Evento = iOX_Events.Procesado

                    ' The log is saved before the insert runs. An error returned by InsertBooksG
                    ' afterwards is not reflected in this entry.
                    bllGeneric.Save(bitacoraInfo)

                    ' The second FillAdditionalBooks overload runs only when the row has a
                    ' non-empty origin. The option flags are passed in a fixed order: barcode,
                    ' PDF, Excel, order number, addenda, no-edit.
                    If Not IsDBNull(errorRowBitacora(ColumnsHeaderIoXML.Origen)) AndAlso Not String.IsNullOrEmpty(errorRowBitacora(ColumnsHeaderIoXML.Origen)) Then
                        Try
                            Dim lsChkbox As New List(Of Boolean)
                            lsChkbox.Add(chbCodigoBarras.Checked)
                            lsChkbox.Add(chbPDF.Checked)
                            lsChkbox.Add(chbExcel.Checked)
                            lsChkbox.Add(chbNumOrden.Checked)
                            lsChkbox.Add(chbAddenda.Checked)
                            lsChkbox.Add(chbNoEdit.Checked)

                            Call New CLS_AdditionalComponentsBAL().FillAdditionalBooks(CStr(errorRowBitacora(ColumnsHeaderIoXML.Origen)), CStr(errorRowBitacora(ColumnsHeaderIoXML.FullFileName)), lsChkbox)
                        Catch ex As Exception
                            ' The error is written to the row after the log was saved, so it does
                            ' not appear in the log entry.
                            errorRowBitacora(ColumnsHeaderIoXML.Resultado) = ex.ToString
                        End Try
                    End If
                End Try

                'Insert into SQL
                Dim atr As String = If(notNeededBitacora.Count > 0, bll.InsertBooksG(), String.Empty)

                If String.IsNullOrEmpty(atr) Then
                    ' When the viewer option is checked, the header schema table is passed on
                    ' after a successful insert.
                    If chbXMLViewer.Checked Then
                        ProcessRows(headerTable)
                    End If
                Else
                    ' Raises the insert error to the outer Catch, which shows it to the user.
                    Throw New Exception(atr)
                End If
            End If

        Catch ex As Exception
            ' Shows rejections from AddXmlFileRow, insert errors and anything thrown outside the
            ' inner Try. The inner Try's own failures are logged instead and never reach this
            ' point.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

End Class
