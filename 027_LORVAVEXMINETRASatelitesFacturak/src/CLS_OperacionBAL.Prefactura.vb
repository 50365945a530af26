' Builds book structures with adjusted tax-field settings, validates a pre-invoice's amounts,
' renders it to a PDF on disk and may print it, and delegates lookups to m_OperacionDAO.
' EsPrefacturaValida sums the detail lines that are not excluded. It compares that sum with the
' subtotal and, for one relation type, with the total of the related documents. PrintPrefactura
' turns the operation into a comprobante, saves it under a year/month/serie folder, fills a report
' template from it, exports and optionally prints. The CreateCfdWithLorvavexLibrary overloads all
' end in the six-argument CreateCfdWithLorvavexLibrary2 with last argument False. Most methods
' wrap a failure in a new Exception carrying a formatted message and write that message to the
' console.
Imports System.Web
Imports LORVAVEX.MINETRA.Satelites.Facturak.Global
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports CFDv32.CFDLib

Partial Public Class CLS_OperacionBAL

#Region " Algoritmo default para facturacion "

    ''' <summary>
    ''' Este es el algoritmo default para facturacion que es los PREPAGOS
    ''' </summary>
    ''' <param name="BookId">Identificador del libro de la serie</param>
    ''' <returns>Retorna la configuracion para los libros de Ventas y Compras comunes, no incluyendo pagos ni nominas</returns>
    ''' <remarks>Creado el 16-Ene-2012 para encapsular el codigo que se usaba en diferentes partes del sistema</remarks>
    Public Function GetConfigurationIvaEnDetalle(ByVal BookId As Integer) As CLS_BookStructure
        Dim oBook As CLS_BookInfo
        Dim oTemplate As CLS_Template
        Dim oConfig As CLS_BookStructure = Nothing

        Try
            ' A BookId of zero or less throws here, and the method's own Catch then wraps that
            ' exception with the formatted message. A template whose Id is not positive makes the
            ' method return Nothing with no error.
            If BookId > 0 Then
                oBook = CType(New CLS_Book, CLS_Book).GetBook(BookId)
                oTemplate = New CLS_Template(oBook.TemplateId)

                If oTemplate.Id > 0 Then

                    Dim oFields As CLS_Template_Field_Collection = oTemplate.Fields
                    Dim oFieldDetIva As CLS_Template_Fields
                    Dim oFieldTotIva As CLS_Template_Fields

                    ' Both fields are fetched by key from the detail section "D" and changed
                    ' before oTemplate is handed to the CLS_BookStructure constructor. The
                    ' line-level IVA field becomes visible, optional and editable, defaults to 0
                    ' and sits at tab index 56.
                    oFieldDetIva = oFields.GetField(p.a(917339849), "D"c)
                    oFieldDetIva.DefaultValue = 0
                    oFieldDetIva.Hide = False
                    oFieldDetIva.isMandatory = False
                    oFieldDetIva.Read_Only = False
                    oFieldDetIva.TabIndex = 56

                    ' The total IVA field is visible but mandatory and read-only, defaults to 0
                    ' and comes later in tab order (64) than the detail field (56).
                    oFieldTotIva = oFields.GetField(p.a(917339710), "D"c)
                    oFieldTotIva.DefaultValue = 0
                    oFieldTotIva.Hide = False
                    oFieldTotIva.isMandatory = True
                    oFieldTotIva.Read_Only = True
                    oFieldTotIva.TabIndex = 64

                    ' Built only when the template was found, with an empty string as the third
                    ' argument; otherwise oConfig stays Nothing.
                    oConfig = New CLS_BookStructure(p.a(917360652), oBook, "", oTemplate)
                End If
            Else
                Throw New Exception(p.a(917360668))
            End If
        Catch ex As Exception
            ' The caught message is embedded in a new Exception, so callers receive only the
            ' message text, not the original exception object.
            Dim strError As String = String.Format(p.a(917361652), ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return oConfig
    End Function

    Public Function GetConfigurationAddendaDalvolio(ByVal BookId As Integer) As CLS_BookStructure
        Dim oBook As CLS_BookInfo
        Dim oTemplate As CLS_Template
        Dim oFieldTotIva As CLS_Template_Fields
        Dim oConfig As CLS_BookStructure = Nothing

        Try
            If BookId > 0 Then
                oBook = CType(New CLS_Book, CLS_Book).GetBook(BookId)
                oTemplate = New CLS_Template(oBook.TemplateId)

                If oTemplate.Id > 0 Then

                    Dim oFields As CLS_Template_Field_Collection = oTemplate.Fields
                    ' Looks up the same detail-section key as the first configuration function but
                    ' changes none of its settings.
                    oFieldTotIva = oFields.GetField(p.a(917339849), "D"c)

                    ' When the lookup yields Nothing, a new blank field object takes its place, so
                    ' the Id check below never runs on Nothing.
                    If oFieldTotIva Is Nothing Then
                        oFieldTotIva = New CLS_Template_Fields
                    End If

                    ' Only a field with Id 0 is appended to the template's collection. A field
                    ' found with a nonzero Id is left as it is.
                    If oFieldTotIva.Id = 0 Then
                        oFields.Add(oFieldTotIva)
                    End If

                    oConfig = New CLS_BookStructure(p.a(917360652), oBook, "", oTemplate)
                End If
            Else
                Throw New Exception(p.a(917360668))
            End If
        Catch ex As Exception
            Dim strError As String = String.Format(p.a(917361599), ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try

        Return oConfig
    End Function

#End Region

#Region " Prefactura "

    ''' <summary>
    ''' Either returns True or throws; it never returns False. TipoComprobante must be set and
    ''' Detalle must hold at least one line, otherwise it throws before any sums are taken.
    ''' </summary>
    Public Function EsPrefacturaValida(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            If OperacionInfo.TipoComprobante Is Nothing Then Throw New Exception(p.a(917361528))
            If OperacionInfo.Detalle Is Nothing OrElse OperacionInfo.Detalle.Count <= 0 Then Throw New Exception(p.a(917361445))

            Dim dblMontoRelacionado As Double
            Dim decMontoRelacionActual As Decimal = 0D
            Dim decImporteIvaActual As Decimal = 0D
            ' These operation-level local taxes are rounded to two decimals and only enter the
            ' related-document total below, not the subtotal check.
            Dim decImporteLocalIeps As Decimal = Math.Round(OperacionInfo.ISHImporte, 2)
            Dim decImporteLocalRetencion As Decimal = Math.Round(OperacionInfo.ImpLocRetenidoImporte, 2)
            Dim decImpuestosTraslado As Decimal = 0D
            Dim decImpuestosRetencion As Decimal = 0D
            Dim decDescuento As Decimal = 0D

            ' Only lines with ExcluirDelCFD False feed the sums. Transferred taxes are IVA plus
            ' IEPS, and retained taxes are the IEPS, ISR and IVA retentions.
            For Each detOperacion As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                If Not detOperacion.ExcluirDelCFD Then
                    decMontoRelacionActual += detOperacion.Importe
                    decImporteIvaActual += detOperacion.IvaImporte

                    decImpuestosTraslado += detOperacion.IvaImporte + detOperacion.IepsImporte
                    decImpuestosRetencion += detOperacion.IepsRetImporte + detOperacion.ISRRetImporte + detOperacion.IVARetImporte
                    decDescuento += detOperacion.DescuentoImporte
                End If

                If OperacionInfo.Version = p.a(917062417) Then   'ahora que ya estamos generando CFDs 3.3 ya no es obligatorio contar con la clave del sat
                    ' The AndAlso skips excluded lines, so a missing Identificacion only fails a
                    ' line that goes into the CFD, and the message names that line's Descripcion.
                    If Not detOperacion.ExcluirDelCFD AndAlso String.IsNullOrEmpty(detOperacion.Identificacion) Then Throw New Exception(String.Format(p.a(917361431), detOperacion.Descripcion))
                End If
            Next

            ' The subtotal check is skipped for the Soldenia interface and for Traslado operations.
            ' With included amounts of 1000.00 and a subtotal of 1000.05 the difference is 0.05
            ' and passes; 1000.10 gives 0.10 and fails.
            If gSystemConfig.InterfaseType <> CLS_ConfiguracionInfo.eInterfaseType.Soldenia AndAlso OperacionInfo.TipoComprobante.TipoOperacion <> TipoOperacion.Traslado Then
                ' The difference is absolute, so a subtotal below the included amounts is treated
                ' the same as one above it.
                Dim decDiferencia As Decimal = Math.Abs(decMontoRelacionActual - OperacionInfo.Subtotal)
                If Convert.ToDouble(decDiferencia) > 0.09D Then
                    Throw New Exception(String.Format(p.a(917361350), decDiferencia))
                End If
            End If

            ' Runs only when the relation type equals one specific code and a related UUID is
            ' present. The related amounts are read by the operation's BookId and Id.
            If OperacionInfo.TipoRelacionCFDIRelacionado = p.a(917030697) AndAlso OperacionInfo.UUIDCFDIRelacionado <> String.Empty Then
                Dim odocBIZ As New CLS_DocumentoRelacionBAL
                Dim arrMontoRelacionado As List(Of CLS_DocumentoRelacionInfo) = odocBIZ.GetDocumentoRelacionTable(OperacionInfo.BookId, OperacionInfo.Id)

                If arrMontoRelacionado IsNot Nothing AndAlso arrMontoRelacionado.Count > 0 Then
                    ' If the list is Nothing or empty the check is skipped. Example: included
                    ' amounts 1000.00, IVA 160.00, no retentions, local taxes or discount give a
                    ' rebuilt total of 1160.00. Related documents summing 1160.05 pass, and
                    ' 1160.20 fail.
                    dblMontoRelacionado = 0
                    For Each dato As CLS_DocumentoRelacionInfo In arrMontoRelacionado
                        dblMontoRelacionado = dblMontoRelacionado + dato.Monto
                    Next

                    'el total nos se puede verificar para una prefactura
                    Dim total2 As Double = Math.Round(decMontoRelacionActual + decImpuestosTraslado - decImpuestosRetencion + decImporteLocalIeps - decImporteLocalRetencion - decDescuento, 2)

                    ' A difference of more than 0.09 either way between the rebuilt total and the
                    ' related amount is rejected.
                    If Math.Abs(total2 - Math.Round(dblMontoRelacionado, 2)) > 0.09D Then
                        Throw New Exception(String.Format(p.a(917361242), total2, dblMontoRelacionado))
                    End If
                End If

            End If

            Return True
        Catch ex As Exception
            ' Every failure above, including the validation throws, is wrapped again here, so the
            ' check's own message ends up inside this outer message.
            Dim strError As String = String.Format(p.a(917362098), ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function


    ''' <summary>
    ''' Builds the comprobante through a new CLS_OperacionBAL instance rather than Me, passing
    ''' Nothing as the second argument. All work depends on finding a serie with a positive BookId.
    ''' </summary>
    Public Function PrintPrefactura(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Dim oCLS_ComprobanteDAO As New CLS_ComprobanteDAO
        Dim cr As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim rptdef As New CrystalDecisions.Shared.DiskFileDestinationOptions
        Dim oOperacionBAL As CLS_OperacionBAL
        Dim oComprobante As CLS_ComprobanteInfo
        Dim oSerie As CLS_SerieInfo
        Dim dsDataSource As DataSet

        Try
            oOperacionBAL = New CLS_OperacionBAL
            oComprobante = oOperacionBAL.GetFakeComprobante(OperacionInfo, Nothing)

            Dim bizTipoComprobante As New CLS_TipoComprobanteBAL
            Dim oTipoComprobante As CLS_TipoComprobanteInfo = bizTipoComprobante.GetTipoComprobante(oComprobante.OperationType)

            Dim bizSerie As New CLS_SerieBAL
            ' The serie is resolved from the comprobante's FolioSeries. If its BookId is not
            ' positive, the method throws at the outer Else.
            oSerie = bizSerie.GetSeriesBySerie(oComprobante.FolioSeries)

            If oSerie.BookId > 0 Then
                ' The output folder combines the configured output directory, the invoice date's
                ' year and month, and the serie name, so files are grouped per month and serie.
                Dim dirFat As String = String.Format(p.a(917029081), Funciones.mod_path_(gSystemConfig.OutputDirectory), Format(Year(oComprobante.InvoiceDate), p.a(917002674)), Format(Month(oComprobante.InvoiceDate), p.a(917002639)), oSerie.Serie)
                ' The file name adds the trimmed serie, the folio number and the current time, so
                ' printing the same folio at different times gives different names.
                Dim archivoSalida As String = String.Format(p.a(917040909), dirFat, oSerie.Serie.Trim(), oComprobante.FolioNumber, Format(Now, p.a(916992252)))
                ' The folder is created first so that SaveToFile and the later export have
                ' somewhere to write.
                If Not IO.Directory.Exists(dirFat) Then Call IO.Directory.CreateDirectory(dirFat)
                If oComprobante IsNot Nothing Then CLS_ComprobanteBAL.SaveToFile(oComprobante, archivoSalida) Else Throw New Exception(p.a(917028970))
                Dim oComprobanteBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL
                dsDataSource = oComprobanteBAL.GetReportDataSource(oComprobante, oSerie)
                ' A dataset with no tables makes the method throw, before any template is loaded.
                If dsDataSource IsNot Nothing AndAlso dsDataSource.Tables.Count > 0 Then
                    Dim oPrintTemplateInfo As CLS_PrintTemplateInfo
                    Dim TemplateDir As String = String.Empty
                    ' With a print rule, the published RPT is located through
                    ' CLS_PrintTemplateBAL. Without one, it is located from the comprobante.
                    ' Either path is appended to TempDirectory.
                    oPrintTemplateInfo = oComprobanteBAL.GetComprobantePrintRule(oComprobante, oSerie, dsDataSource)
                    If oPrintTemplateInfo IsNot Nothing Then
                        Dim bizPrint As New CLS_PrintTemplateBAL
                        TemplateDir = gSystemConfig.TempDirectory & bizPrint.LookForRPTPublished(oPrintTemplateInfo)
                    Else
                        TemplateDir = gSystemConfig.TempDirectory & oComprobanteBAL.LookForRPTPublished(oComprobante)
                    End If

                    ' The template has to be loaded before its data source and QR parameters can
                    ' be set on it.
                    cr.Load(TemplateDir)
                    cr.SetDataSource(dsDataSource)
                    oComprobanteBAL.LoadQRCodeParameters(cr, oComprobante)

                    ' The export file name is derived from archivoSalida, so the PDF sits next to
                    ' the saved comprobante.
                    rptdef.DiskFileName = String.Format(p.a(917039814), archivoSalida)
                    cr.ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                    cr.ExportOptions.ExportFormatType = ExportFormatType.WordForWindows

                    Dim oPdfFormatOptions As New PdfRtfWordFormatOptions()
                    cr.ExportOptions.ExportFormatOptions = oPdfFormatOptions

                    ' This second format assignment replaces WordForWindows, so Export writes a
                    ' PDF using the PdfRtfWordFormatOptions set just above.
                    cr.ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat
                    cr.ExportOptions.DestinationOptions = rptdef
                    cr.Export()
                    rptdef = Nothing

                    Dim bizTipoComprobante1 As New CLS_TipoComprobanteBAL
                    ' An Ingreso comprobante uses the invoice printer settings, and any other type
                    ' uses the note settings. The printer name is overridden only when the
                    ' configured name is not blank.
                    Dim tipoCfd As TypeCFD = bizTipoComprobante1.GetTipoComprobante(oComprobante.OperationType).TipoCfd
                    If tipoCfd = TypeCFD.Ingreso Then
                        If gSystemConfig.AutomaticSendToPrinterFactura Then
                            If gSystemConfig.PrinterNameFacturas.Trim <> String.Empty Then cr.PrintOptions.PrinterName = gSystemConfig.PrinterNameFacturas.Trim()
                            ' Prints Impresiones copies, uncollated; start and end page 0 ask the
                            ' engine for all pages.
                            cr.PrintToPrinter(oComprobante.Impresiones, False, 0, 0)
                        End If
                    Else
                        If gSystemConfig.AutomaticSendToPrinterNota Then
                            If gSystemConfig.PrinterNameNotas.Trim <> String.Empty Then cr.PrintOptions.PrinterName = gSystemConfig.PrinterNameNotas.Trim()
                            cr.PrintToPrinter(oComprobante.Impresiones, False, 0, 0)
                        End If
                    End If
                Else
                    Throw New Exception(p.a(917039828))
                End If
            Else
                Throw New Exception(p.a(917040349))
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' The report document is disposed whether the export and printing succeeded or failed.
            If cr IsNot Nothing Then cr.Dispose()
            If rptdef IsNot Nothing Then rptdef = Nothing
        End Try
    End Function

    Public Function Delete(ByVal BookId As Integer, ByVal DocumentNumber As Integer) As Boolean
        Try
            ' The document is bound to the book found by BookId and then addressed by
            ' DocumentNumber before it is deleted. The method returns True or throws a wrapped
            ' exception.
            Dim oDocument As New CLS_Book_Document(CType(New CLS_Book, CLS_Book).GetBook(BookId))
            oDocument.SetNumDocto(DocumentNumber)
            oDocument.Delete()

            Return True
        Catch ex As Exception
            Dim strError As String = String.Format(p.a(917362019), ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    'Por Numero de Control (cuando ya estamos seguros que ya se copio a la tabla de pedidos en Sistema Adsa0.
    'Sirve para facturar.
    Public Function GetOperacionByNumeroControl(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Return Me.m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
    End Function

    'Por Id (solo cuando estamos en None para pedidos y polizas, por que Id se refiere a la Operacion en si y el numero de control esta en la tabla de pendientes pero todavia no ha sido migrado a la operacion).
    'Sirve para facturar.
    Public Function GetOperacionPolizaCXCByUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal UUID As String) As CLS_OperacionInfo
        Return Me.m_OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, UUID)
    End Function

    'Por numero de control (solo cuando estamos en Pendientes en el caso de la migration ya que los pedidos ya tienen serie pero ninguna de las dos cosas es folio).
    'Regresa el Id
    'Sirve para Pendientes, Cheque, Pagare Servicio a clientes
    Public Function GetOperacionByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As String
        Return Me.m_OperacionDAO.getOperacionByFolioNumber(SerieInfo, FolioNumber)
    End Function

    'Sirve para Facturar poliza cxc
    Public Function GetOperacionPolizaCXCByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As CLS_OperacionInfo
        Return Me.m_OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, FolioNumber)
    End Function
    ''' <summary>
    ''' Passes its arguments straight to m_OperacionDAO without checking them and returns the DAO's
    ''' result unchanged.
    ''' </summary>
    Public Function UpdatePrepagoTEMP(ByVal SerieInfo As CLS_SerieInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Return Me.m_OperacionDAO.UpdatePrepagoTEMP(SerieInfo, ComprobanteInfo)
    End Function

    ''' <summary>
    ''' Delegates to m_OperacionDAO with no arguments and returns its result.
    ''' </summary>
    Public Function AlterObservacionesPagos() As Integer
        Return Me.m_OperacionDAO.AlterObservacionesPagos
    End Function

    ''' <summary>
    ''' Delegates to m_OperacionDAO with the operation Id, serie name and order number, and returns
    ''' the DAO's result.
    ''' </summary>
    Public Function UpdatePedidoPreFactura(ByVal OperacionId As Integer, ByVal SerieName As String, ByVal Pedido As Integer) As Integer
        Return Me.m_OperacionDAO.UpdatePedidoPreFactura(OperacionId, SerieName, Pedido)
    End Function

#End Region

    ''' <summary>
    ''' Visits each serie from GetSeriesComprobantes, resolves its book name by BookId, and updates
    ''' the field only for books that exist. The first failure stops the loop and is wrapped with a
    ''' formatted message.
    ''' </summary>
    Public Sub cxcCampo_StatusSemaforo()
        Dim bizSerie As New CLS_SerieBAL
        Try
            Dim bookName As String = String.Empty
            Dim bizSerieBAL As New CLS_SerieBAL
            Dim liSeries As List(Of CLS_SerieInfo) = bizSerieBAL.GetSeriesComprobantes()
            For Each oSerieInfo As CLS_SerieInfo In liSeries
                Dim bizLibro As New CLS_Book
                bookName = bizLibro.GetBookName(oSerieInfo.BookId)
                If bizLibro.ChkifBookExists(bookName) Then
                    Me.cxcCampo_StatusSemaforo(bookName)
                End If
            Next
        Catch ex As Exception
            Dim strError As String = String.Format(p.a(917361988), ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a help entry by description and takes the first match's Id. If none is found,
    ''' idHelp stays 0 and nothing is changed. The lookup sits outside the Try, so its errors reach
    ''' the caller without wrapping.
    ''' </summary>
    Public Sub cxcCampo_StatusSemaforo(ByVal bookName As String)
        Dim bizBook As New CLS_Book
        Dim oBookInfo As CLS_BookInfo = bizBook.GetBook(bookName)
        Dim cField As New CLS_Template_Fields
        Dim idHelp As Integer = 0
        Dim bizHelp As New CLS_HELP
        Dim oHelp As New CLS_TabEstInfo
        oHelp.Description = p.a(917361928)
        Dim helps As List(Of CLS_TabEstInfo) = bizHelp.FindBy(oHelp)
        If Not helps Is Nothing Then
            If helps.Count > 0 Then
                idHelp = helps.Item(0).Id
            End If
        End If
        Try
            If idHelp > 0 Then
                With cField
                    .FieldName = p.a(917361941)
                    .SectionType = "E"c
                    .TemplateId = oBookInfo.TemplateId
                End With
                ' Searches section "E" of the book's template for the named field. Only the first
                ' match gets the help Id, is hidden and is saved.
                Dim cFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(cField)
                If Not cFields Is Nothing Then
                    If cFields.Count > 0 Then
                        cField = cFields.Item(0)
                        cField.HelpId = idHelp
                        cField.Hide = True
                        cField.Save()
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reads and writes m_ErrorLimites directly, with no validation or side effects.
    ''' </summary>
    Public Property ErrorLimites() As Boolean
        Get
            Return Me.m_ErrorLimites
        End Get
        Set(ByVal value As Boolean)
            m_ErrorLimites = value
        End Set
    End Property

    Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        ' Same as calling the two-argument overload with no addenda.
        Return CreateCfdWithLorvavexLibrary(OperacionInfo, Nothing)
    End Function

    Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As Integer
        ' Asks for saving, checking for an existing comprobante and user invoice control. It
        ' reports 1 when a comprobante comes back and 0 when Nothing does.
        If CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo, True, True, True) IsNot Nothing Then
            Return 1
        Else
            Return 0
        End If
    End Function

    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
        ' Defaults to no addenda and all three flags True.
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, Nothing, True, True, True)
    End Function

    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As CLS_ComprobanteInfo
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo, True, True, True)
    End Function

    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo, ByVal SaveComprobante As Boolean, ByVal VerifyExistingComprobante As Boolean, ByVal UserInvoiceControl As Boolean) As CLS_ComprobanteInfo
        ' Fills in False for the sixth argument, so every overload above reaches the full version
        ' with that value.
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo, SaveComprobante, VerifyExistingComprobante, UserInvoiceControl, False)
    End Function

End Class
