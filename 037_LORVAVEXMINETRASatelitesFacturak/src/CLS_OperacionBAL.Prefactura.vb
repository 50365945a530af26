' Adds prefactura handling to the operation business class: validating a prefactura's totals
' before it becomes a CFD, rendering a preview report to PDF and optionally printing it, deleting
' book documents, and adjusting template fields of books. Many lookups are passed straight to the
' class's m_OperacionDAO, and the CreateCfdWithLorvavexLibrary overloads all funnel into one
' six-argument CreateCfdWithLorvavexLibrary2 call with default flags filled in. Several methods
' read the shared gSystemConfig for output folders, interface type and printer settings. Most
' methods catch errors, prefix the class and method name, write them to the console and rethrow a
' new exception.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.Funciones

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Logic.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Logic.EntityObjects


Partial Public Class CLS_OperacionBAL

    ''' <summary>
    ''' Loads the book by Id and builds its template. It makes sure the template's field collection
    ''' holds a detail-section ('D') field named "PorcDstoDet", then wraps the book info and
    ''' template in a CLS_BookStructure labelled "eFacturas". It returns Nothing when the template
    ''' Id is not positive, and throws for a non-positive BookId.
    ''' </summary>
    Public Function GetConfigurationAddendaDalvolio(ByVal BookId As Integer) As CLS_BookStructure
        Dim BookStructure As CLS_BookStructure = Nothing

        Try
            If BookId > 0 Then
                ''Obtener la ruta campo de prepago o pocentajes de descuento por concepto
                Dim mBook As New CLS_Book()
                Dim mBookInfo As CLS_BookInfo = mBook.GetBook(BookId)

                Dim Template = New CLS_Template(mBookInfo.TemplateId)

                If Template.Id > 0 Then
                    Dim ParentFields = Template.Fields
                    ' When no such field exists, a new one is created. Its Id is 0, so the check
                    ' below adds it to the same collection the template carries into the
                    ' BookStructure.
                    Dim DocField As CLS_Template_Fields = ParentFields.GetField("PorcDstoDet", "D"c)

                    If DocField Is Nothing Then
                        DocField = New CLS_Template_Fields
                    End If

                    With DocField
                    End With

                    If DocField.Id = 0 Then
                        ParentFields.Add(DocField)
                    End If


                    BookStructure = New CLS_BookStructure("eFacturas", mBookInfo, "", Template)
                End If
            Else
                ' This is thrown inside the Try, so the caller receives it with the
                ' "CLS_OperacionBAL.GetConfigurationAddendaDalvolio: " prefix added by the Catch.
                Throw New Exception("No encontré el book especificado.")
            End If


        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("CLS_OperacionBAL.GetConfigurationAddendaDalvolio: {0}", ex.Message)
            System.Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try

        Return BookStructure
    End Function

    ''' <summary>
    ''' Returns True or throws; the message of whichever check fails first becomes the exception
    ''' text. Checks run in this order: comprobante type, non-empty detail, product keys for version
    ''' 3.3, header subtotal, then the related-documents total for relation type "01".
    ''' </summary>
    Public Function EsPrefacturaValida(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            If OperacionInfo.TipoComprobante Is Nothing Then
                Throw New Exception("No especificó el tipo de operacion de la prefactura.")
            End If

            If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then
                Throw New Exception("Su prefactura no tiene conceptos [Detalle].")
            End If

            Dim mSubTotal As Decimal = Decimal.Zero
            Dim mImpuesto As Decimal = Decimal.Zero

            ' ISH and local retained tax are taken from the header, rounded to two decimals, and
            ' used only in the related-documents total below.
            Dim mISH As Decimal = Math.Round(OperacionInfo.ISHImporte, 2)
            Dim mImpLocRetenido As Decimal = Math.Round(OperacionInfo.ImpLocRetenidoImporte, 2)
            Dim mTotalImpuestosTrasladados As Decimal = Decimal.Zero
            Dim mTotalImpuestosRetenidos As Decimal = Decimal.Zero
            Dim mTotalDescuento As Decimal = Decimal.Zero
            ' Lines flagged ExcluirDelCFD add nothing to any sum and skip the product-key check,
            ' yet they still count toward the non-empty detail requirement above.
            For Each mDetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                If Not (mDetalleInfo.ExcluirDelCFD) Then
                    mSubTotal = Decimal.Add(mSubTotal, mDetalleInfo.Importe)
                    mImpuesto = Decimal.Add(mImpuesto, mDetalleInfo.IvaImporte)

                    'Se suma el total de impuestos trasladados y los impuestos retenidos para calcular a detalle 
                    mTotalImpuestosTrasladados = Decimal.Add(mTotalImpuestosTrasladados, Decimal.Add(mDetalleInfo.IvaImporte, mDetalleInfo.IepsImporte))
                    ' The retained total per line is IEPS retained plus ISR retained plus IVA
                    ' retained. The transferred total on the line above is IVA plus IEPS.
                    mTotalImpuestosRetenidos = Decimal.Add(mTotalImpuestosRetenidos, Decimal.Add(Decimal.Add(mDetalleInfo.IepsRetImporte, mDetalleInfo.ISRRetImporte), mDetalleInfo.IVARetImporte))
                    'Se suma el importe total de descuentos para el cálculo del total a detalle
                    mTotalDescuento = Decimal.Add(mTotalDescuento, mDetalleInfo.DescuentoImporte)
                End If

                'Si es una version 33 valido que los conceptos o productos tengan una clave que se debe poner en la pantalla de catalogo productos
                If OperacionInfo.Version = "3.3" Then
                    ' The version is compared as the exact string "3.3". Any included line with a
                    ' null or empty Identificacion stops validation at that line.
                    If Not (mDetalleInfo.ExcluirDelCFD) Then
                        If String.IsNullOrEmpty(mDetalleInfo.Identificacion) Then
                            Throw New Exception(String.Format("El producto {0} no tiene clave de producto", mDetalleInfo.Descripcion))
                        End If
                    End If
                End If

            Next

            'No debería checarse si la llamada a los WS de SoldeNia no estan disponibles
            If gSystemConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Soldenia Then
                'La llamada a los servicios no estan disponibles
            Else
                ' The subtotal check is skipped entirely for the Soldenia interface and for
                ' Traslado operations.
                If OperacionInfo.TipoComprobante.TipoOperacion <> TipoOperacion.Traslado Then

                    Dim mDif As Decimal = Math.Abs(Decimal.Subtract(mSubTotal, OperacionInfo.Subtotal))
                    ' The tolerance is strictly greater than 0.09. A detail sum of 100.00 against
                    ' a header of 100.10 gives 0.10 and throws, while a header of 100.05 passes.
                    If Convert.ToDouble(mDif) > 0.09 Then
                        Throw New Exception(String.Format("El subtotal calculado por conceptos [Detalle] no cuadra con el Subtotal especificado en el encabezado de la prefactura ({0}).", mDif))
                    End If

                End If
            End If

            ' The related-document check runs only for relation type "01" with a non-empty UUID.
            ' The documents are loaded by the prefactura's BookId and Id, and a Nothing or empty
            ' result skips the check.
            If OperacionInfo.TipoRelacionCFDIRelacionado = "01" AndAlso OperacionInfo.UUIDCFDIRelacionado <> "" Then
                Dim mDocumentoRelacionBAL As New CLS_DocumentoRelacionBAL()
                Dim mDocumentoRelacionCol = mDocumentoRelacionBAL.GetDocumentoRelacionTable(OperacionInfo.BookId, OperacionInfo.Id)

                If mDocumentoRelacionCol IsNot Nothing AndAlso mDocumentoRelacionCol.Count > 0 Then
                    Dim TotalMontoAplicado As Double = 0
                    For Each mDocumentoRel As CLS_DocumentoRelacionInfo In mDocumentoRelacionCol
                        TotalMontoAplicado += mDocumentoRel.Monto
                    Next

                    ' Total = subtotal + transferred − retained + ISH − local retained − discount,
                    ' rounded to two decimals. For example, 1000 + 160 − 0 + 30 − 0 − 50 gives
                    ' 1140.00.
                    Dim mTotalComprobante As Double = Convert.ToDouble(Math.Round(Decimal.Subtract(Decimal.Subtract(Decimal.Add(Decimal.Subtract(Decimal.Add(mSubTotal, mTotalImpuestosTrasladados), mTotalImpuestosRetenidos), mISH), mImpLocRetenido), mTotalDescuento), 2))

                    'Validamos 
                    If Math.Abs(mTotalComprobante - Math.Round(TotalMontoAplicado, 2)) > 0.09 Then
                        ' Reached when the difference exceeds 0.09. For example, a total of
                        ' 1140.00 against related amounts summing to 1139.90 differs by 0.10.
                        Throw New Exception(String.Format("El total de la prefactura {0} no cuadra con la suma de los montos de los Documentos Relacionados {1}. Favor de editar la prefactura o los Documentos Relacionados", mTotalComprobante, TotalMontoAplicado))
                    End If

                End If
            End If

            Return True


        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("CLS_OperacionBAL.EsPrefacturaValida: {0}", ex.Message)
            System.Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)

        End Try
    End Function
    ''' <summary>
    ''' Builds an unsaved comprobante from the operation and writes it to a per-serie folder under
    ''' OutputDirectory. It then fills the Crystal report, exports it as a PDF next to that file,
    ''' and may print it depending on the CFD type and printer settings.
    ''' </summary>
    Public Function PrintPrefactura(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        ' Both objects are created before the Try so the Finally block can dispose the report
        ' whatever happens.
        Dim mReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim mDiskFileDestinationOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions

        Try
            'Variables a utilizar
            Dim tResult As Integer = 0

            Dim mDAO = New CLS_ComprobanteDAO
            Dim mOperacion As New CLS_OperacionBAL
            ' The comprobante comes from GetFakeComprobante on a separate CLS_OperacionBAL
            ' instance, and a Nothing result stops printing immediately.
            Dim mComprobante As CLS_ComprobanteInfo = mOperacion.GetFakeComprobante(OperacionInfo, Nothing)
            If mComprobante Is Nothing Then
                Throw New Exception("Ocurrio un problema al generar el paquete de envio ().")
            End If

            'Obtengo TipoComprobante
            Dim mTipoComprobante As New CLS_TipoComprobanteBAL
            Dim mTipoComprobanteInfo As CLS_TipoComprobanteInfo = mTipoComprobante.GetTipoComprobante(mComprobante.OperationType)

            'Obtengo la serie si se encuentra

            Dim Serie As New BusinessLayer.CLS_SerieBAL
            ' The serie is looked up by the comprobante's FolioSeries; a serie without a positive
            ' BookId ends in the exception at the bottom of this method.
            Dim oSerieInfo = Serie.GetSeriesBySerie(mComprobante.FolioSeries)

            ' The folder is mod_path_(OutputDirectory), then "_", a four-digit year and a
            ' two-digit month (month 3 becomes "03"), then "\_", the serie and a trailing "\".
            If oSerieInfo.BookId > 0 Then
                'Obtenemos la ruta del archivo para notificación
                Dim mRutaSerie As String = String.Format("{0}_{1}{2}\_{3}\",
                                                             mod_path_(gSystemConfig.OutputDirectory),
                                                             Format(Year(mComprobante.InvoiceDate), "00##"),
                                                             Format(Month(mComprobante.InvoiceDate), "0#"), oSerieInfo.Serie)

                ' The base name is folder + trimmed serie + folio number + "_" + a timestamp to
                ' the second, with no extension. The saved comprobante and the ".pdf" export share
                ' this name, and prints in different seconds never overwrite each other.
                Dim mArchivoDestino As String = String.Format("{0}{1}{2}_{3}",
                                                                  mRutaSerie,
                                                                  oSerieInfo.Serie.Trim, mComprobante.FolioNumber, Format(Now, "yyyyMMddHHmmss"))

                If Not IO.Directory.Exists(mRutaSerie) Then
                    IO.Directory.CreateDirectory(mRutaSerie)
                End If

                If mComprobante IsNot Nothing Then
                    CLS_ComprobanteBAL.SaveToFile(mComprobante, mArchivoDestino)
                Else
                    Throw New Exception("Ocurrio un problema al generar el paquete de envio ().")
                End If

                'Tengo que obtener el reporte con el proceso de comprobante, y serie
                Dim mComprobanteBAL As New CLS_ComprobanteBAL
                ' The data source must contain at least one table, otherwise no report is built
                ' and an exception is raised.
                Dim lDt As DataSet = mComprobanteBAL.GetReportDataSource(mComprobante, oSerieInfo)
                If lDt IsNot Nothing AndAlso lDt.Tables.Count > 0 Then
                    ''Obtenemos la regla de impresión para predicción de reporte
                    Dim mCrpTemplateInfo As CLS_PrintTemplateInfo = mComprobanteBAL.GetComprobantePrintRule(mComprobante, oSerieInfo, lDt)
                    Dim mRutaFactura As String = ""
                    ' A print rule's template takes priority over the comprobante's own published
                    ' RPT. Either name is joined to TempDirectory by plain concatenation.
                    If mCrpTemplateInfo IsNot Nothing Then
                        Dim mCrpTemplateBAL As New CLS_PrintTemplateBAL
                        mRutaFactura = gSystemConfig.TempDirectory & mCrpTemplateBAL.LookForRPTPublished(mCrpTemplateInfo)
                    Else
                        mRutaFactura = gSystemConfig.TempDirectory & mComprobanteBAL.LookForRPTPublished(mComprobante)
                    End If

                    ' The report must be loaded before the data source and QR parameters are
                    ' applied to it.
                    mReportDocument.Load(mRutaFactura)
                    mReportDocument.SetDataSource(lDt)

                    'Aquí me debe setear los valores de Impresión
                    mComprobanteBAL.LoadQRCodeParameters(mReportDocument, mComprobante)

                    mDiskFileDestinationOptions.DiskFileName = String.Format("{0}.pdf", mArchivoDestino)
                    mReportDocument.ExportOptions.ExportDestinationType = CrystalDecisions.[Shared].ExportDestinationType.DiskFile
                    mReportDocument.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.WordForWindows

                    mReportDocument.ExportOptions.ExportFormatOptions = New CrystalDecisions.[Shared].PdfRtfWordFormatOptions
                    mReportDocument.ExportOptions.ExportFormatType = CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat
                    mReportDocument.ExportOptions.DestinationOptions = mDiskFileDestinationOptions
                    mReportDocument.Export()
                    mDiskFileDestinationOptions = Nothing

                    ' Ingreso comprobantes use the invoice printer settings and every other type
                    ' uses the note settings. A blank printer name leaves the report's default
                    ' printer, and the copy count is the comprobante's Impresiones.
                    If (New CLS_TipoComprobanteBAL).GetTipoComprobante(mComprobante.OperationType).TipoCfd = TypeCFD.Ingreso Then
                        If gSystemConfig.AutomaticSendToPrinterFactura Then
                            If gSystemConfig.PrinterNameFacturas.Trim <> String.Empty Then
                                mReportDocument.PrintOptions.PrinterName = gSystemConfig.PrinterNameFacturas.Trim
                            End If
                            mReportDocument.PrintToPrinter(mComprobante.Impresiones, False, 0, 0)
                        End If
                    Else
                        If gSystemConfig.AutomaticSendToPrinterNota Then
                            If gSystemConfig.PrinterNameNotas.Trim <> String.Empty Then
                                mReportDocument.PrintOptions.PrinterName = gSystemConfig.PrinterNameNotas.Trim
                            End If
                            mReportDocument.PrintToPrinter(mComprobante.Impresiones, False, 0, 0)
                        End If
                    End If

                    Try
                    Catch exPrint As Exception
                    End Try
                Else
                    Throw New Exception("No fue posible obtener la fuente de origen del reporte.")
                End If
            Else
                Throw New Exception("No encontré el id del book de la serie utilizada.")
            End If

        Catch ex As Exception
            ' Unlike the other methods, errors here are rethrown without a method-name prefix.
            Throw ex
        Finally
            If Not (mReportDocument Is Nothing) Then
                mReportDocument.Dispose()
            End If
            If Not (mDiskFileDestinationOptions Is Nothing) Then
                mDiskFileDestinationOptions = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads the book, positions the document object on the given number and deletes it. Errors
    ''' carry the prefix "CLS_OperacionDAO.Delete", which is the text to search for in console
    ''' output.
    ''' </summary>
    Public Function Delete(ByVal BookId As Integer, ByVal DocumentNumber As Integer) As Boolean
        Try
            Dim mBook As New CLS_Book()
            Dim mDocument As New CLS_Book_Document(mBook.GetBook(BookId))
            mDocument.SetNumDocto(DocumentNumber)
            mDocument.Delete()
            Return True
        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("CLS_OperacionDAO.Delete: {0}", ex.Message)
            System.Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Function

    ''' <summary>
    ''' These lookups and updates go straight to m_OperacionDAO with no checks here. Note that
    ''' GetOperacionByFolioNumber returns a String, not an operation.
    ''' </summary>
    Public Function GetOperacionByNumeroControl(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Return m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
    End Function
    Public Function GetOperacionPolizaCXCByUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal UUID As String) As CLS_OperacionInfo
        Return m_OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, UUID)
    End Function

    Public Function GetOperacionByFolioNumber(SerieInfo As CLS_SerieInfo, FolioNumber As String) As String
        Return m_OperacionDAO.getOperacionByFolioNumber(SerieInfo, FolioNumber)
    End Function

    Public Function GetOperacionPolizaCXCByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As CLS_OperacionInfo
        Return m_OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, FolioNumber)
    End Function
    Public Function UpdatePrepagoTEMP(ByVal SerieInfo As CLS_SerieInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Return m_OperacionDAO.UpdatePrepagoTEMP(SerieInfo, ComprobanteInfo)
    End Function

    Public Function AlterObservacionesPagos() As Integer
        Return m_OperacionDAO.AlterObservacionesPagos()
    End Function

    ''' <summary>
    ''' Walks every serie returned by GetSeriesComprobantes, resolves its book name from BookId, and
    ''' configures the StatusSemaforo field for each book that exists. Series sharing a book update
    ''' the same field again with the same values.
    ''' </summary>
    Public Sub cxcCampo_StatusSemaforo()
        Try
            Dim filtrobook As String = ""
            Dim z_BookSerieBAL As New CLS_SerieBAL
            z_BookSerieBAL = New CLS_SerieBAL
            Dim GetBooks As List(Of CLS_SerieInfo)
            Dim eBookName As String

            GetBooks = z_BookSerieBAL.GetSeriesComprobantes()

            For Each BookClave As CLS_SerieInfo In GetBooks
                Dim eBook_DisAtrrBAL As New CLS_Book
                eBookName = eBook_DisAtrrBAL.GetBookName(BookClave.BookId)
                If eBook_DisAtrrBAL.ChkifBookExists(eBookName) Then
                    cxcCampo_StatusSemaforo(eBookName)
                End If
            Next
        Catch ex As Exception
            Dim ErrorMessage As String = String.Format("CLS_OperacionBAL.cxcCampo_StatusSemaforo: {0}", ex.Message)
            Console.WriteLine(ErrorMessage)
            Throw New Exception(ErrorMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the help entry described "AYUDA-StatusCobranza" and uses the first match's Id. When
    ''' none exists nothing is changed. The help lookup sits outside the Try, so its errors
    ''' propagate directly.
    ''' </summary>
    Public Sub cxcCampo_StatusSemaforo(bookName As String)
        Dim eBook_DisAtrrBAL As New CLS_Book
        Dim booInfo As CLS_BookInfo = eBook_DisAtrrBAL.GetBook(bookName)
        Dim z_Template_FieldsBAL As New CLS_Template_Fields
        Dim mHelpID As Integer = 0
        Dim mHelp As New CLS_HELP
        Dim tabest_Info As New CLS_TabEstInfo
        tabest_Info.Description = "AYUDA-StatusCobranza"
        Dim mHelp_InfoCol As List(Of CLS_TabEstInfo) = mHelp.FindBy(tabest_Info)
        If mHelp_InfoCol IsNot Nothing AndAlso mHelp_InfoCol.Count > 0 Then
            mHelpID = mHelp_InfoCol(0).Id
        End If
        Try
            If mHelpID > 0 Then
                ' The new CLS_Template_Fields object serves only as search criteria: header
                ' section 'E', name "StatusSemaforo", and the book's template.
                Dim Template_Field_ = z_Template_FieldsBAL
                Template_Field_.FieldName = "StatusSemaforo"
                Template_Field_.SectionType = "E"c
                Template_Field_.TemplateId = booInfo.TemplateId
                Dim tFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Template_Field_)

                If tFields IsNot Nothing AndAlso tFields.Count > 0 Then
                    ' Only the first match is updated. Replacing the criteria object with the
                    ' found record makes Save act on the stored field, which gets the help Id
                    ' attached and is hidden.
                    Template_Field_ = tFields(0)
                    Template_Field_.HelpId = mHelpID
                    Template_Field_.Hide = True

                    Template_Field_.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Plain read/write access to m_ErrorLimites with no validation.
    ''' </summary>
    Public Property ErrorLimites() As Boolean
        Get
            Return m_ErrorLimites
        End Get
        Set(ByVal value As Boolean)
            m_ErrorLimites = value
        End Set
    End Property

    ''' <summary>
    ''' Passes Nothing as addenda. The overload below reports 1 when a comprobante was produced and
    ''' 0 when the result is Nothing.
    ''' </summary>
    Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Return CreateCfdWithLorvavexLibrary(OperacionInfo, Nothing)
    End Function

    Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As Integer
        Dim mComprobanteInfo As CLS_ComprobanteInfo = CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo, True, True, True)
        If mComprobanteInfo IsNot Nothing Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' These overloads default SaveComprobante, VerifyExistingComprobante and UserInvoiceControl to
    ''' True.
    ''' </summary>
    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, Nothing, True, True, True)
    End Function

    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo, True, True, True)
    End Function

    ''' <summary>
    ''' Adds False as the sixth argument, so every overload in this class reaches the same
    ''' six-parameter method.
    ''' </summary>
    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo, ByVal SaveComprobante As Boolean, ByVal VerifyExistingComprobante As Boolean, ByVal UserInvoiceControl As Boolean) As CLS_ComprobanteInfo
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo, SaveComprobante, VerifyExistingComprobante, UserInvoiceControl, False)
    End Function

End Class
