' Runs an endless polling service that turns rows from a shared interface database into CFDI
' documents for several companies. Each pass runs the XML import, then walks the pending invoice
' rows, then the pending payment rows, and then sleeps. For every row it picks the company
' configuration, points the global DbSystem at that company's database and keeps the connection
' string it reads back in cachedProjectID for the DAO and BAL calls that follow. Invoice rows are
' saved, stamped or cancelled, booked, mailed and reported back, while payment rows are stamped as
' payment complements with their cxc policy, or cancelled together with that policy. Progress goes
' to the DataRow returned by SetNewMensaje, and results go to the source through
' ExecuteFeedBackProcess and the UpdateFeedBack methods, while shared globals such as
' gSystemConfig and gGeneralConfig are overwritten row by row.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const CanceComproSAT As String = "CanceComproSAT"
        ''' <summary>
        ''' Used as the exception message, the log text and the feedback description when a payment
        ''' comprobante is already cancelled and its version is none of 3.2, 3.3 or 4.0. Like every
        ''' constant in this block, its value is its own identifier, so that literal word is what
        ''' the log and the source system receive.
        ''' </summary>
        Private Const CompYaCancelado As String = "CompYaCancelado"
        Private Const Complemento_Pago As String = "Complemento_Pago"
        Private Const ESTATUSIGNORADO As String = "ESTATUSIGNORADO"
        ''' <summary>
        ''' Logged through SetNewMensaje as soon as GetNumDocByNoControl finds a payment document
        ''' for a cancellation row, before its complement is read.
        ''' </summary>
        Private Const ExisteBitacoraError As String = "ExisteBitacoraError"
        Private Const GenericSQLConn As String = "GenericSQLConn"
        Private Const MENSAJEPROYECTOPAGOSINEXISTE As String = "MENSAJEPROYECTOPAGOSINEXISTE"
        Private Const MENSAJEPROYECTOSINFNOEXISTE As String = "MENSAJEPROYECTOSINFNOEXISTE"
        ''' <summary>
        ''' Logged once the payment comprobante to cancel has been loaded, right before the code
        ''' checks whether it is already cancelled.
        ''' </summary>
        Private Const NoCanceComprobaCore As String = "NoCanceComprobaCore"
        ''' <summary>
        ''' Logged when the comprobante is already cancelled and its isCancelledSAT flag is True, so
        ''' no new cancellation request is made for it.
        ''' </summary>
        Private Const NoCanceComprobaSAT As String = "NoCanceComprobaSAT"
        Private Const NombreInterfase As String = "NombreInterfase"
        Private Const NumeroControlIgnorado As String = "NumeroControlIgnorado"
        Private Const REGISTRO_CONTABLE_CREACION As String = "REGISTRO_CONTABLE_CREACION"
        Private Const REGISTRO_CONTABLE_VENTA As String = "REGISTRO_CONTABLE_VENTA"
        ''' <summary>
        ''' The code that reads the global configuration uses the full
        ''' LORVAVEX.EVRERA.[GLOBAL].CONFIG path, so it gets that configuration property, not this
        ''' constant of the same name.
        ''' </summary>
        Private Const SystemConnectionString As String = "SystemConnectionString"
        ''' <summary>
        ''' Logged right before CancelaCFDIRetry runs for a comprobante that is marked cancelled but
        ''' whose isCancelledSAT flag is False. CanceComproSAT is logged next only when that call
        ''' returns more than zero.
        ''' </summary>
        Private Const VuelveCancelarSAT As String = "VuelveCancelarSAT"

        ''' <summary>
        ''' Does not return on its own: it loops until an exception escapes the per-row handlers,
        ''' then shows the message and exits. Each pass imports files, processes invoice rows,
        ''' processes payment rows and waits five seconds. Rows are handled one at a time on the
        ''' calling thread. A failure in one row is logged, reported and written back before the
        ''' next row starts, so one bad row does not stop the others.
        ''' </summary>
        Public Sub ProcessFacturasMultiEmpresa() Implements IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa
            Try
                ' Sets the culture once for this thread, so every pass formats dates and converts
                ' strings through CDec, CDate and Convert.ToDateTime under es-MX rules unless a
                ' format or culture is given explicitly.
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
                ' Declared outside both loops and shared by the invoice and payment phases.
                ' Invoice rows replace it at the start of their Try, while payment rows replace it
                ' only once the Estatus branch is chosen. The row handlers read whatever instance
                ' it holds when they run.
                Dim operacionGenerica As CLS_InterfaseGenericOperationInfo = Nothing

                Dim GenericOperacion As CLS_OperacionInfo
                Dim GenericBitacora As DataRow = Nothing
                Dim GenericDataArr As CLS_SerieInfo
                Dim GenericComprobaBAL As CLS_ComprobanteBAL
                Dim listOfOperations As List(Of CLS_OperacionInfo)
                Dim ListOfPagos As List(Of CLS_Pago)
                Dim GenericComprobante As CLS_ComprobanteInfo
                Dim RecepPagBAL As CLS_RecepcionPagosBAL
                Dim ErrorMessage As String
                Dim ErrorDetalle As String
                Dim ClienteInfo As CLS_ClienteInfo
                Dim productoBAL As CLS_ProductoBAL
                Dim LstOfErrorMessageAux As List(Of String)
                Dim LstOfErrorMessage As List(Of String)
                Dim ListOfErrores As List(Of String)
                Dim infoOperacionPago As CLS_OperacionInfo
                Dim eBookConfigObj As CLS_ConfiguracionInfo
                Dim ErrorMessageSequence As String = String.Empty
                'variables generales
                Dim ListConfig As List(Of CLS_ConfiguracionInfo)
                Dim ClienteBAL As CLS_ClienteBAL
                Dim ConnectionString As String
                Dim DbSystem As String
                ' Despite its name it holds a connection string: the global SystemConnectionString
                ' read right after DbSystem is switched to the current row's company. The
                ' FilesDAO, the payment BALs and several DAO calls for that row receive it
                ' explicitly.
                Dim cachedProjectID As String = Nothing
                Dim infoFiles As DataRow
                Dim pagoInfo As CLS_Pago
                Dim ListOfErrorMessage2 As List(Of String) = Nothing
                Dim ClienteID As Integer = 0
                Dim serieInfoPago As CLS_SerieInfo
                Dim listOfErrores2 As List(Of String) = Nothing
                Dim listResidenciaFiscal As List(Of String)
                Dim SucursalInfo As CLS_SurcursalInfo
                Dim SucursalDAO As CLS_SucursalDAO
                Dim ItemCancelado As DataRow
                Dim ArchivoTXT As String
                Dim FileNameTXT As String
                Dim ConfigCuentaPago As String
                ' CotROPagos, seCanceloFact and SupPolizaCXCCancelo are read by the payment row
                ' handler to decide whether it calls SavePrePago after a failure.
                Dim CotROPagos As Boolean
                Dim seCanceloFact As Boolean
                Dim SupPolizaCXCCancelo As String
                Dim cadena As String = String.Empty

                ' Read once before the loop into locals. The global DbSystem is switched for each
                ' row later, so these locals keep only the values present at start-up, and the
                ' per-row connection string comes from cachedProjectID instead.
                ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
                DbSystem = LORVAVEX.EVRERA.[GLOBAL].CONFIG.DbSystem
                ClienteBAL = New CLS_ClienteBAL
                productoBAL = New CLS_ProductoBAL
                ' Project configurations are read once, before the loop. Every pass and every row
                ' picks its company from this same list, so a configuration change is only seen
                ' after the method is started again.
                ListConfig = CLS_ConfiguracionBAL.GetProjectConfigurationList
                ' Loaded here only when nothing has been loaded yet. Invoice rows reload it after
                ' their company switch, and payment rows reload it through a BAL bound to
                ' cachedProjectID, so this load mainly covers code that runs before the first row.
                If IsNothing(gGeneralConfig) Then
                    gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If

                ' Runs until an exception reaches the outer Catch. Exceptions inside a row are
                ' caught per row, so only failures outside the row handlers, or thrown from inside
                ' a handler itself, stop the loop.
                While True
                    ' Runs at the start of every pass, before the import step and before any
                    ' interface row is read.
                    VerifyInterfaseConnection()
                    Try
                        ' An import failure is only logged through the message-only SetNewMensaje
                        ' overload. The pass goes on to the invoice and payment rows anyway.
                        ExecuteImportProcess(ListConfig)
                    Catch ex As Exception
                        SetNewMensaje(String.Format("Error al Import XML los archivos. Detalle del error {0}", ex.Message))
                    End Try

                    'Llamada al metodo que obtiene las facturas desde la tabla de interface
                    Dim InvoiceDAO As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                    Dim GenericData As DataTable = InvoiceDAO.GetInvoicesToProcessMultiEmpresa()
                    ' Cleared once per pass, not per row. Within a pass it keeps the previous
                    ' row's log row until SetNewMensaje with the new operation replaces it.
                    GenericBitacora = Nothing
                    For Each GenericDataN As DataRow In GenericData.Rows

                        ' Reset before the Try so the row handler does not see the previous row's
                        ' comprobante. Until stamping or a lookup replaces it, its UUID, folio and
                        ' stamp date are whatever a new CLS_ComprobanteInfo holds.
                        GenericComprobante = New CLS_ComprobanteInfo
                        Try

                            ' Fresh objects for each row. GenericOperacion is the operation that
                            ' gets saved, stamped and mailed. operacionGenerica mirrors the
                            ' interface row and is the object passed to UpdateFeedBackInfo at the
                            ' end.
                            operacionGenerica = New CLS_InterfaseGenericOperationInfo
                            GenericOperacion = New CLS_OperacionInfo
                            ClienteInfo = New CLS_ClienteInfo

                            ' Id and Fecha keep the new object's defaults when their column is
                            ' DBNull. The text columns go through ToString.Trim, which turns
                            ' DBNull into an empty string.
                            If Not IsDBNull(GenericDataN.Item("Id")) Then operacionGenerica.Id = GenericDataN.Item("Id")
                            operacionGenerica.NumeroControl = GenericDataN.Item("NoControl").ToString.Trim
                            operacionGenerica.NumeroOrden = GenericDataN.Item("Request").ToString.Trim
                            operacionGenerica.NumeroRemision = GenericDataN.Item("remision").ToString.Trim
                            operacionGenerica.Serie.Serie = GenericDataN.Item("Serie").ToString.Trim
                            If Not IsDBNull(GenericDataN.Item("Fecha")) Then operacionGenerica.FechaFactura = GenericDataN.Item("Fecha")
                            operacionGenerica.RfcEmisor = GenericDataN.Item("RFC")
                            ' Opens the log row for this operation. The returned DataRow is passed
                            ' to every later SetNewMensaje call for the row, including the ones in
                            ' the row handler.
                            GenericBitacora = SetNewMensaje(operacionGenerica, 0, False, "Información de Conexión.")

                            'Validamos la multiempresa
                            gSystemConfig = GetCompanyFacturakDatabase(GenericDataN, ListConfig)

                            If Not gSystemConfig Is Nothing Then
                                ' The global database is switched first and SystemConnectionString
                                ' is read afterwards, so cachedProjectID holds the value seen
                                ' after the switch. InvoiceDAO and the FilesDAO below both work
                                ' with that value.
                                LORVAVEX.EVRERA.[GLOBAL].CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                cachedProjectID = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
                                InvoiceDAO.FacturakConnectionString = cachedProjectID

                            Else
                                ' sin config multiempresa.
                                If ListConfig.Exists(Function(c) c.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak) Then
                                    ' Every feedback list in this method has seven entries in this
                                    ' order: user, UUID, series, folio or control number, stage
                                    ' label, description and stamp date. Positions with no value
                                    ' get String.Empty.
                                    ListOfErrores = New List(Of String)
                                    ListOfErrores.Add((GenericDataN.Item("Usuario").ToString))
                                    ListOfErrores.Add(String.Empty)
                                    ListOfErrores.Add(operacionGenerica.Serie.Serie)
                                    ListOfErrores.Add((GenericDataN.Item("NoControl").ToString))
                                    ListOfErrores.Add("MULTI-EMPRESA")
                                    ' The label and the message are joined without a separator, so
                                    ' the description sent is "Desc. del errorRFC no existe en
                                    ' multi=empresa.". Every feedback description in this method
                                    ' is built the same way.
                                    ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", "RFC no existe en multi=empresa."))
                                    ListOfErrores.Add(String.Empty)
                                    ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                                End If
                                ' Reaches the row handler with gSystemConfig still Nothing, so the
                                ' handler sends no second feedback entry. It still logs, marks the
                                ' row as processed with an error and calls both CoreException
                                ' error routines.
                                Throw New Exception(String.Format("RFC no existe en multi=empresa. RFC={0}", GenericDataN.Item("RFC").ToString))
                            End If

                            ' Reloaded for every row after the database switch instead of reusing
                            ' the instance loaded before the loop. The CFDVersion and
                            ' CxCContabilizaAutomatica checks below read this instance.
                            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                            SetNewMensaje(GenericBitacora, 888, True, "Generandolas Carpetas.")

                            'Llamada al metodo que obtiene la operacion con los datos del documento
                            operacionGenerica = InvoiceDAO.GetGenericSQLOperation(operacionGenerica)

                            ' Set header values
                            GenericOperacion.Receptor.ClaveCliente = operacionGenerica.IDCliente
                            ' The series-type and related-document checks run only for
                            ' DraroTro_To_Facturak rows. Each failure sends feedback to the source
                            ' system first and then throws, so the row also goes through the row
                            ' handler.
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then

                                ' FilesDAO is built with cachedProjectID, so the series catalogue
                                ' is read for the current company. infoFiles is the DataRow
                                ' returned for the row's trimmed Serie.
                                Dim FilesDAO As New CLS_FilesGenericDAO(cachedProjectID)
                                infoFiles = FilesDAO.GetCatalogoSeries(GenericDataN.Item("Serie").ToString.Trim)
                                Dim Titulo As String = String.Empty
                                ' With NoTipoComprobante 1, a row whose TipoComprobante is exactly
                                ' "Facturas" is rejected with a TIPO DE COMPROBANTE entry, and any
                                ' other text passes. Titulo only feeds the message text.
                                If infoFiles.Item("NoTipoComprobante") = 1 Then
                                    If GenericDataN.Item("TipoComprobante").ToString = "Facturas" Then
                                        Titulo = CLS_FoliosSeriesDAO.strFactura
                                        Dim ListOfErrores10 As New List(Of String)
                                        ListOfErrores10.Add((GenericDataN.Item("Usuario").ToString))
                                        ListOfErrores10.Add(String.Empty)
                                        ListOfErrores10.Add(operacionGenerica.Serie.Serie)
                                        ListOfErrores10.Add((GenericDataN.Item("NoControl").ToString))
                                        ListOfErrores10.Add("TIPO DE COMPROBANTE")
                                        ListOfErrores10.Add(String.Format("{0}{1}", "Desc. del error", String.Format("El tipo de comprobante de la serie capturada {0} en SINF no es de {1}", infoFiles.Item("Serie"), Titulo)))
                                        ListOfErrores10.Add(String.Empty)
                                        ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores10)
                                        Throw New Exception(String.Format("El tipo de comprobante de la serie capturada {0} en SINF no es de {1}", infoFiles.Item("Serie"), Titulo))
                                    End If
                                ElseIf infoFiles.Item("NoTipoComprobante") = 2 Then
                                    ' With NoTipoComprobante 2, the row is rejected when its
                                    ' TipoComprobante is one of these four texts. Titulo is taken
                                    ' from CLS_FoliosSeriesDAO, and "Pagos" and "Notas de Crédito"
                                    ' both get strNotaCredito. Any other TipoComprobante passes.
                                    If GenericDataN.Item("TipoComprobante").ToString = ("Pagos") Or GenericDataN.Item("TipoComprobante").ToString = "Notas de Crédito" Or GenericDataN.Item("TipoComprobante").ToString = "Notas de Cargo" Or GenericDataN.Item("TipoComprobante").ToString = "Facturas de Traslado" Then
                                        If GenericDataN.Item("TipoComprobante").ToString = ("Pagos") Then
                                            Titulo = CLS_FoliosSeriesDAO.strNotaCredito
                                        End If
                                        If GenericDataN.Item("TipoComprobante").ToString = ("Notas de Crédito") Then
                                            Titulo = CLS_FoliosSeriesDAO.strNotaCredito
                                        End If
                                        If GenericDataN.Item("TipoComprobante").ToString = ("Facturas de Traslado") Then
                                            Titulo = CLS_FoliosSeriesDAO.strFacturaTraslado
                                        End If
                                        If GenericDataN.Item("TipoComprobante").ToString = ("Notas de Cargo") Then
                                            Titulo = CLS_FoliosSeriesDAO.strNotaCargo
                                        End If
                                        Dim ListOfErrores10 As New List(Of String)
                                        ListOfErrores10.Add((GenericDataN.Item("Usuario").ToString))
                                        ListOfErrores10.Add(String.Empty)
                                        ListOfErrores10.Add(operacionGenerica.Serie.Serie)
                                        ListOfErrores10.Add((GenericDataN.Item("NoControl").ToString))
                                        ListOfErrores10.Add("TIPO DE COMPROBANTE")
                                        ListOfErrores10.Add(String.Format("{0}{1}", "Desc. del error", String.Format("El tipo de comprobante de la serie capturada {0} en SINF no es de {1}", infoFiles.Item("Serie"), Titulo)))
                                        ListOfErrores10.Add(String.Empty)
                                        ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores10)
                                        Dim respuestaError10 As String = String.Format("El tipo de comprobante de la serie capturada {0} en SINF no es de {1}", infoFiles.Item("Serie"), Titulo)
                                        Throw New Exception(respuestaError10)
                                    End If
                                End If
                                ' When the series' NoTipoRelacion equals FilesDAO.GetNC, the
                                ' operation must carry both a relation type and a related UUID. Or
                                ' evaluates both tests, so either one being empty or Nothing
                                ' triggers the DOC. RELACIONADO rejection.
                                If infoFiles.Item("NoTipoRelacion") = FilesDAO.GetNC Then
                                    If String.IsNullOrEmpty(operacionGenerica.TipoRelacionCFDIRelacionado) Or String.IsNullOrEmpty(operacionGenerica.UUIDCFDIRelacionado) Then
                                        Dim ListOfErrores29 As New List(Of String)
                                        ListOfErrores29.Add((GenericDataN.Item("Usuario").ToString))
                                        ListOfErrores29.Add(String.Empty)
                                        ListOfErrores29.Add(operacionGenerica.Serie.Serie)
                                        ListOfErrores29.Add((GenericDataN.Item("NoControl").ToString))
                                        ListOfErrores29.Add("DOC. RELACIONADO")
                                        ListOfErrores29.Add(String.Format("{0}{1}", "Desc. del error", "La operación debe de tener Tipo de Relacíón CFDI y UUID. CFDI del Proceso de la Ventana de CFDI para Notas de Credito y Notas de Cargo del modulo de Facturación."))
                                        ListOfErrores29.Add(String.Empty)
                                        ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores29)
                                        Throw New Exception("La operación debe de tener Tipo de Relacíón CFDI, UUID. CFDI del Proceso de la Ventana de CFDI para Notas de Credito y Notas de Cargo del modulo de Facturación.")
                                    End If
                                End If
                            End If
                            SetNewMensaje(GenericBitacora, 888, True, "Cargando Información.")

                            ' Both branches assign the folio through SetFolioNumber. The
                            ' DraroTro_To_Facturak branch first sets FacturakFolio to the row's
                            ' NoControl.
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                operacionGenerica.FacturakFolio = GenericDataN.Item("NoControl").ToString
                                SetFolioNumber(operacionGenerica)
                                GenericDataArr = operacionGenerica.Serie
                            Else
                                SetFolioNumber(operacionGenerica)
                                GenericDataArr = operacionGenerica.Serie
                            End If

                            ' SetValuesToOperation copies the interface data into
                            ' GenericOperacion. The catalogue saves, the client lookup and the
                            ' header save below all read the values it sets, so it has to run
                            ' before them.
                            SetNewMensaje(GenericBitacora, 1, False, "Calculando datos de Factura")
                            SetValuesToOperation(operacionGenerica, GenericOperacion)

                            ' For version 4.0 operations the receptor and the detail are always
                            ' passed to the catalogue saves. For any other version, the
                            ' AutoSaveClients and AutoSaveProducts flags of the row's company
                            ' decide.
                            If GenericOperacion.Version = "4.0" Then
                                ClienteBAL.SaveToFillCatalog(GenericOperacion.Receptor)
                                productoBAL.SaveToFillCatalog(GenericOperacion.Detalle)
                            Else
                                If gSystemConfig.AutoSaveClients Then
                                    ClienteBAL.SaveToFillCatalog(GenericOperacion.Receptor)
                                End If
                                If gSystemConfig.AutoSaveProducts Then
                                    productoBAL.SaveToFillCatalog(GenericOperacion.Detalle)
                                End If
                            End If

                            ' ASIGNA RECEPTOR.
                            If GenericOperacion.IDCliente = 0 Then
                                ' With no client id, the client is looked up by RFC alone;
                                ' otherwise by RFC and the given key. A hit replaces IDCliente
                                ' with the id found. A Nothing result leaves IDCliente as it was
                                ' and ClienteInfo as Nothing, which the check after the header
                                ' save turns into a CLIENTE error.
                                ClienteInfo = ClienteBAL.GetClienteByRfc(GenericOperacion.Receptor.Rfc)
                                If Not ClienteInfo Is Nothing Then
                                    GenericOperacion.IDCliente = ClienteInfo.Id
                                End If
                            Else
                                ClienteInfo = ClienteBAL.GetClienteByRfcClave(GenericOperacion.Receptor.Rfc, GenericOperacion.IDCliente)
                                If Not ClienteInfo Is Nothing Then
                                    GenericOperacion.IDCliente = ClienteInfo.Id
                                End If
                            End If

                            'Se guarda solo el encabezado.
                            Dim OperacionBAL As New CLS_OperacionBAL
                            Dim OperacionID As Integer
                            ' Saves only the header, under the series in GenericDataArr, and
                            ' returns its id, which is kept in OperacionID for the cancellation
                            ' lookup below. The save happens before the client and product checks,
                            ' so a row rejected by them already has a saved header.
                            OperacionID = OperacionBAL.Save(GenericDataArr, GenericOperacion)
                            GenericOperacion.Id = OperacionID
                            ' After the save, GenericOperacion gets the same series object that
                            ' was passed to Save. The relation, comprobante creation and mailing
                            ' steps read it from there.
                            GenericOperacion.Serie = operacionGenerica.Serie
                            ' Only relation type "04" adds the related documents, with the amount
                            ' from operacionGenerica.MontoCFDisRelacionados. Other relation types
                            ' go on without them.
                            If GenericOperacion.TipoRelacionCFDIRelacionado = "04" Then
                                AddDocumentosRelacion(GenericOperacion, operacionGenerica.MontoCFDisRelacionados)
                            End If
                            'Condiciones para adicionar campos adicionales
                            AddAditionalFieldsToOperacion(operacionGenerica, GenericOperacion)
                            ' The foreign trade detail is saved only when the CCE list exists and
                            ' has entries. AndAlso keeps a Nothing list from being counted.
                            If GenericOperacion.CCE IsNot Nothing AndAlso GenericOperacion.CCE.Count > 0 Then
                                SetNewMensaje(GenericBitacora, 1, False, "Guardando Detalle Comercio Exterior.")
                                OperacionBAL.SaveTo(CLS_ComercioExteriorBAL.BookName, GenericOperacion)
                            End If

                            SetNewMensaje(GenericBitacora, 1, True, "Guardando Detalle.")

                            ' A known client without an account key, under CFD version 4.0, is
                            ' recorded through LogBitacoraError("C") and a DOC_Cliente record. A
                            ' failure there only reaches the event log and does not stop the row.
                            If ClienteInfo IsNot Nothing Then
                                If String.IsNullOrEmpty(ClienteInfo.CveCtaContable) AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Ver40 Then
                                    Try
                                        LogBitacoraError("C", ClienteInfo.Id)
                                        Dim BitacoraInterfaseAlphaBAL As New CLS_BitacoraInterfaseAlphaBAL
                                        BitacoraInterfaseAlphaBAL.Save(FillBitacoraObject(GenericOperacion, "DOC_Cliente", 0))
                                    Catch ex As Exception
                                        CLS_EventLog.WriteToEventLog(ex.Message, "Facturak", EventLogEntryType.Error, "Error")
                                    End Try
                                End If
                            Else
                                ' An unknown client stops the row. In DraroTro_To_Facturak mode a
                                ' CLIENTE entry is sent first, and the thrown message names the
                                ' receptor RFC.
                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                    Dim ListOfErrores26 As New List(Of String)
                                    ListOfErrores26.Add((GenericDataN.Item("Usuario").ToString))
                                    ListOfErrores26.Add(String.Empty)
                                    ListOfErrores26.Add(operacionGenerica.Serie.Serie)
                                    ListOfErrores26.Add((GenericDataN.Item("NoControl").ToString))
                                    ListOfErrores26.Add("CLIENTE")
                                    ListOfErrores26.Add(String.Format("{0}{1}", "Desc. del error", "CLIENTE No existe."))
                                    ListOfErrores26.Add(String.Empty)
                                    ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores26)
                                End If
                                Throw New Exception(String.Format("Cliente No Existe Favor de dar de alta con RFC {0} para poder contabilizar", GenericOperacion.Receptor.Rfc))
                            End If

                            Dim Productos As DataTable = Nothing
                            ' Products without an account are checked only under CFD version 4.0
                            ' and only when the operation has detail lines. The table is read once
                            ' per row and filtered once per line.
                            If GenericOperacion.Detalle.Count > 0 AndAlso gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Ver40 Then
                                Productos = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                Dim Row() As DataRow

                                For Cont As Integer = 0 To GenericOperacion.Detalle.Count - 1
                                    ' The key goes into the filter as a quoted string literal,
                                    ' with single quotes doubled. This call sits outside the
                                    ' inner Try, so a Select error reaches the row handler.
                                    Row = Productos.Select(String.Concat("clave = '", GenericOperacion.Detalle(Cont).Identificacion.ToString.Replace("'", "''"), "' "))
                                    If Not IsNothing(Row) AndAlso Row.Length > 0 Then
                                        ' Only the first matching row is used. The CInt conversion
                                        ' sits outside the inner Try, so a non-numeric ProductoId
                                        ' reaches the row handler. Failures in LogBitacoraError or
                                        ' in the DOC_Producto save are swallowed without any log
                                        ' entry, and the loop goes on with the next line.
                                        Dim ProductoId As Integer = CInt(Row(0)("ProductoId"))
                                        Try
                                            LogBitacoraError("P", ProductoId)
                                            Dim BitacoraInterfaseAlphaBAL As New CLS_BitacoraInterfaseAlphaBAL
                                            BitacoraInterfaseAlphaBAL.Save(FillBitacoraObject(GenericOperacion, "DOC_Producto", Cont))
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Next
                            End If

                            ' Editable rows stop after the header and the bitacora records are
                            ' saved. They are marked processed without error, written back and
                            ' printed as a prefactura, and no comprobante is created. Continue For
                            ' skips the write-back after the Try, which is why UpdateFeedBackInfo
                            ' is called here.
                            If operacionGenerica.esEditable Then
                                operacionGenerica.IsError = False
                                operacionGenerica.FacturakProcesado = True
                                InvoiceDAO.UpdateFeedBackInfo(operacionGenerica)
                                SetNewMensaje(GenericBitacora, 1, True, "Preview de documento.")
                                OperacionBAL.PrintPrefactura(GenericOperacion)
                                SetNewMensaje(GenericBitacora, 888, False, "Obtenido informacion completa")
                                Continue For
                            End If

                            ' Ingreso operations with payment method "PPD" get GenPago set before
                            ' the comprobante is created. Any other combination leaves GenPago as
                            ' SetValuesToOperation left it.
                            If GenericOperacion.TipoComprobante.TipoCfd = TypeCFD.Ingreso Then
                                If GenericOperacion.MetodoPago = "PPD" Then
                                    GenericOperacion.GenPago = True
                                End If
                            End If

                            SetNewMensaje(GenericBitacora, 2, False, "Se agrego y se va a timbrar el documento.")

                            ' Created before the Estatus branch because the stamping path and the
                            ' cancellation path both use this instance.
                            GenericComprobaBAL = New CLS_ComprobanteBAL
                            ' Estatus "C" marks a row to cancel. Any other value, including an
                            ' empty one, goes to stamping.
                            If operacionGenerica.Estatus <> "C" Then
                                ' The addenda is looked up once, and the retry below reuses the
                                ' same instance.
                                Dim AddendaConfig As CLS_AddendaInfo = GetAddendaToOperacion(GenericOperacion)
                                Try
                                    GenericComprobante = OperacionBAL.CreateCfdWithLorvavexLibrary2(GenericOperacion, AddendaConfig)
                                Catch ex As Exception
                                    ' When the message contains "ePreTimbrado", the BAL's
                                    ' m_ErrorLimites flag is set and creation is tried exactly
                                    ' once more. If that second call throws, the exception leaves
                                    ' this Catch and goes to the row handler without the feedback
                                    ' sent in the Else branch.
                                    If ex.Message.Contains("ePreTimbrado") Then
                                        OperacionBAL.m_ErrorLimites = True
                                        GenericComprobante = OperacionBAL.CreateCfdWithLorvavexLibrary2(GenericOperacion, AddendaConfig)
                                    Else
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ' Removes the markers and a fixed list of whole
                                            ' sentences with exact String.Replace calls, leaving
                                            ' the rest of the message. For example, "---- Inicio
                                            ' ----El RFC Emisor no cumple con el formato.---- Fin
                                            ' ----" becomes empty, so the description sent is just
                                            ' "Desc. del error". The same list is repeated in the
                                            ' invoice row handler, the payment stamping Catch and
                                            ' the payment row handler.
                                            ErrorMessage = ex.Message.ToString.Replace("<|||>", String.Empty).Replace("---- Inicio ----", String.Empty).Replace("---- Fin ----",
                                                     String.Empty).Replace("El tipo de relacion no aplica para la sustitucion de folios fiscales anteriores  . El CFDI relacionado no es Valido.", String.Empty).Replace("El Receptor del CFDI no se encuentra en la lista de Listados Publicados para tareas de Persona Fisica o Moral. Con actividad cancelada por ACREEDORES DIVERSOS.", String.Empty).Replace("El CFDI Origen no cumple con la estructura del encabezado de comprobante o no contiene el nodo y/o elemento Conceptos.", String.Empty).Replace("El CFDI no cumple con la descripcion de la clave cfscfd.xslt.", String.Empty).Replace("El RFC del Emisor esta repetido en el Archivo dentro del Mismo .text.", String.Empty).Replace("El RFC Emisor no cumple con el formato.", String.Empty).Replace("El RFC de la operacion no se encuentra en la lista RFC dentro del medio de defensa para no llevar acabo facturas globales.", String.Empty).Replace("La version SAT de la cadena original y del certificado no son validas.", String.Empty).Replace("El Codigo Postal no es valido para le tarea de Persona Fisica o Moral.", String.Empty).Replace("El RFC del Receptor del CFDI no se encuentra dentro de la lista de Listados Publicados para tareas de Persona Fisica o Moral por VENDEDOR NO COMERCIAL.", String.Empty)

                                            ListOfErrores = New List(Of String)
                                            ListOfErrores.Add((GenericDataN.Item("Usuario").ToString))
                                            ListOfErrores.Add(String.Empty)
                                            ListOfErrores.Add(operacionGenerica.Serie.Serie)
                                            ListOfErrores.Add((GenericDataN.Item("NoControl").ToString))
                                            ListOfErrores.Add("CREAR CFD")
                                            ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", ErrorMessage))
                                            ListOfErrores.Add(String.Empty)
                                            ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                                        End If
                                        ' Only the message is carried forward. The row handler
                                        ' below sends its own "CREAR CFD" feedback for the same
                                        ' error, so in DraroTro_To_Facturak mode the source system
                                        ' receives two entries for one stamping failure.
                                        Throw New Exception(ex.Message)
                                    End If
                                End Try

                                ' Automatic accounting runs only after a successful stamp on the
                                ' non-cancel path. The type comes from the series' OperationType:
                                ' Ingreso books an invoice and Egreso a credit note, both under
                                ' the series text and GenericOperacion.FolioNumber. Other types
                                ' are not booked here.
                                If gGeneralConfig.CxCContabilizaAutomatica = True Then
                                    Dim ContaFacturaBAL As New CLS_ContabilizaBAL
                                    Dim BookCpbteAutomatico As Integer = GenericDataArr.BookId
                                    Dim numDoc As String = GenericOperacion.FolioNumber
                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(GenericDataArr.OperationType).TipoCfd = TypeCFD.Ingreso Then
                                        Dim datosFactura As CLS_Book_Document = ContaFacturaBAL.ObtenInfoFACTURA(GenericDataArr.Serie, numDoc)
                                        ContaFacturaBAL.ContabilizaFactura(numDoc, datosFactura)
                                    End If

                                    If New CLS_TipoComprobanteBAL().GetTipoComprobante(GenericDataArr.OperationType).TipoCfd = TypeCFD.Egreso Then
                                        Dim datosNotaC As CLS_Book_Document = ContaFacturaBAL.ObtenInfoFACTURA(GenericDataArr.Serie, numDoc)
                                        ContaFacturaBAL.ContabilizaNotaDeCredito(numDoc, datosNotaC)
                                    End If

                                End If
                            Else ' SE DETECTO UN DOCUMENTO QUE SE DEBE CANCELAR.

                                Dim ComprobanteRelacionadoPago As New CLS_ComprobanteInfo
                                Dim ListOfDoctosRelacion As New List(Of CLS_DoctoRelacionado)
                                Dim RecepcionPgsBAL As New CLS_RecepcionPagosBAL
                                ' Looks for a comprobante under the series and the header id just
                                ' saved for this row. When one is found, it is cancelled here
                                ' together with any payment comprobantes linked to its UUID.
                                GenericComprobante = GenericComprobaBAL.GetComprobante(GenericDataArr.Serie, OperacionID)

                                If Not IsNothing(GenericComprobante) Then

                                    ' The integer returned by CancelaComprobante goes to
                                    ' ContabilizaFactCancelada. The folio is copied into
                                    ' GenericOperacion before that call receives it.
                                    Dim cancel As Integer = GenericComprobaBAL.CancelaComprobante(GenericComprobante, False)
                                    GenericOperacion.FolioNumber = GenericComprobante.FolioNumber
                                    ContabilizaFactCancelada(cancel, GenericOperacion)
                                    ' Every payment document linked to the cancelled UUID is
                                    ' followed to its payment comprobante through its book id and
                                    ' document number. Each one is cancelled with True and its
                                    ' cancellation is booked, and an empty list skips the loop.
                                    ' This path then falls through to the success part below,
                                    ' which mails and reports the cancelled comprobante.
                                    ListOfDoctosRelacion = RecepcionPgsBAL.GetDocuByUUID(GenericComprobante.UUID)
                                    If ListOfDoctosRelacion.Count > 0 Then
                                        For i As Integer = 0 To ListOfDoctosRelacion.Count - 1
                                            ItemCancelado = New CLS_RecepcionPagosBAL().GetNum_DocBookIdByOperationID(CStr(ListOfDoctosRelacion(i).OperacionId))
                                            ComprobanteRelacionadoPago = GenericComprobaBAL.GetComprobanteByBookIdNum_Doc(CStr(ItemCancelado(CLS_RecepcionPagosDAO.col_BookId_Comprobante)), CStr(ItemCancelado(CLS_RecepcionPagosDAO.col_Num_Doc_Comprobante)))
                                            GenericComprobaBAL.CancelaComprobante(ComprobanteRelacionadoPago, True)
                                            ContabilizaPagoCancelado(ComprobanteRelacionadoPago, CStr(ListOfDoctosRelacion(i).OperacionId))
                                        Next
                                    End If

                                Else
                                    ' No comprobante matched the saved header. The header is
                                    ' deleted when it is not marked generated, and then the
                                    ' cancelled-comprobantes table is searched by the row's
                                    ' control number.
                                    If GenericOperacion.IsGenerated = False Then
                                        OperacionBAL.Delete(GenericOperacion.BookId, GenericOperacion.Id)
                                    End If
                                    ' The control number is quoted with single quotes doubled, so
                                    ' A'1 becomes the filter NoControl = 'A''1'. Only the first
                                    ' match is used, through its UUID column.
                                    Dim ResultReturn As DataRow() = GenericComprobaBAL.GetComprobantesCanceladosTable.Select(String.Format("NoControl = '{0}'", GenericOperacion.NumeroControl.ToString.Replace("'", "''")))
                                    If ResultReturn.Length > 0 Then
                                        GenericComprobante = GenericComprobaBAL.GetComprobante(ResultReturn(0).Item(CLS_ComprobanteDAO.col_mstrCFDUUID).ToString)
                                    End If

                                    ' A comprobante found this way is cancelled and booked, and in
                                    ' DraroTro_To_Facturak mode a GENERACION entry is sent here.
                                    ' The code then falls through to the success part, which sends
                                    ' its own GENERACION entry for the same comprobante.
                                    If Not IsNothing(GenericComprobante) Then
                                        Dim cancel As Integer = GenericComprobaBAL.CancelaComprobante(GenericComprobante, False)
                                        'Se contabiliza el comprobante Cancelado
                                        ContabilizaFactCancelada(cancel, GenericOperacion)
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ListOfErrores = New List(Of String)
                                            ListOfErrores.Add(GenericDataN.Item("Usuario").ToString)
                                            ListOfErrores.Add(GenericComprobante.UUID)
                                            ListOfErrores.Add(GenericComprobante.FolioSeries)
                                            ListOfErrores.Add(GenericComprobante.FolioNumber)
                                            ListOfErrores.Add("GENERACION")
                                            ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", "DOCUMENTO GENERADO CORRECTAMENTE."))
                                            ListOfErrores.Add(GenericComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                            ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                                        End If

                                    Else
                                        ' Nothing to cancel. The row is closed as processed
                                        ' without error and written back here, because Continue
                                        ' For skips the write-back after the Try. In
                                        ' DraroTro_To_Facturak mode it is reported with an empty
                                        ' UUID and date.
                                        operacionGenerica.IsError = False
                                        operacionGenerica.FacturakProcesado = True
                                        InvoiceDAO.UpdateFeedBackInfo(operacionGenerica)
                                        SetNewMensaje(GenericBitacora, 888, False, "Obtenido informacion completa")
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ListOfErrores = New List(Of String)
                                            ListOfErrores.Add(GenericDataN.Item("Usuario").ToString)
                                            ListOfErrores.Add(String.Empty)
                                            ListOfErrores.Add(operacionGenerica.Serie.Serie)
                                            ListOfErrores.Add(GenericDataN.Item("NoControl").ToString)
                                            ListOfErrores.Add("GENERACION")
                                            ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", "DOCUMENTO GENERADO CORRECTAMENTE."))
                                            ListOfErrores.Add(String.Empty)
                                            ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                                        End If
                                        Continue For
                                    End If
                                End If
                            End If

                            'actualiza parametros en operacion_info si salio exitoso el timbrado.
                            operacionGenerica.IsGenerated = True
                            ' Reached after stamping, or after a cancellation that found a
                            ' comprobante. FacturakSerieFolio joins series and folio with no
                            ' separator, so series A and folio 15 give A15.
                            operacionGenerica.FacturakFolio = GenericComprobante.FolioNumber
                            operacionGenerica.FacturakSerie = GenericComprobante.FolioSeries
                            operacionGenerica.FacturakSerieFolio = String.Format("{0}{1}", GenericComprobante.FolioSeries, GenericComprobante.FolioNumber)
                            operacionGenerica.FacturakXml = GenericComprobante.CFDXML
                            operacionGenerica.FacturakFhaHoraCFD = GenericComprobante.InvoiceDate
                            operacionGenerica.FacturakUUID = GenericComprobante.UUID
                            SetNewMensaje(GenericBitacora, 2, True, "Se paso a comprobante.")

                            ' In DraroTro_To_Facturak mode the enum name itself is passed to
                            ' SendByMail3 as the text-file argument; in any other mode an empty
                            ' string is passed.
                            ArchivoTXT = String.Empty
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                ArchivoTXT = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString
                            End If

                            SetNewMensaje(GenericBitacora, 3, False, "Enviar invoice por mail.")

                            ' The document type comes from the comprobante's OperationType.
                            ' Ingreso and Egreso use their own copy count, mail, printer and
                            ' printer name settings. Any other type is always mailed and printed,
                            ' on the invoice printer.
                            Select Case New CLS_TipoComprobanteBAL().GetTipoComprobante(GenericComprobante.OperationType).TipoCfd

                                Case TypeCFD.Ingreso
                                    ' A per-operation count above 1 wins over the configured
                                    ' count: Impresiones 3 prints 3 copies, while 0 or 1 falls
                                    ' back to NumberOfCopiesFactura. Credit notes follow the same
                                    ' rule with NumberOfCopiesNotas.
                                    If GenericOperacion.Impresiones > 1 Then
                                        GenericComprobante.Impresiones = GenericOperacion.Impresiones
                                    Else
                                        GenericComprobante.Impresiones = gSystemConfig.NumberOfCopiesFactura
                                    End If
                                    ' The row's Usuario column is the last argument, and
                                    ' ArchivoTXT is the enum name or empty, as set above.
                                    GenericComprobaBAL.SendByMail3(GenericComprobante, GenericOperacion, gSystemConfig.AutomaticSendToMailFactura, gSystemConfig.AutomaticSendToPrinterFactura, gSystemConfig.PrinterNameFacturas, gSystemConfig.PrinterNameFacturasAux, ArchivoTXT, GenericDataN.Item("Usuario").ToString)

                                Case TypeCFD.Egreso
                                    If GenericOperacion.Impresiones > 1 Then
                                        GenericComprobante.Impresiones = GenericOperacion.Impresiones
                                    Else
                                        GenericComprobante.Impresiones = gSystemConfig.NumberOfCopiesNotas
                                    End If
                                    GenericComprobaBAL.SendByMail3(GenericComprobante, GenericOperacion, gSystemConfig.AutomaticSendToMailNota, gSystemConfig.AutomaticSendToPrinterNota, gSystemConfig.PrinterNameNotas, String.Empty, ArchivoTXT, GenericDataN.Item("Usuario").ToString)

                                Case Else
                                    GenericComprobaBAL.SendByMail3(GenericComprobante, GenericOperacion, True, True, gSystemConfig.PrinterNameFacturas, String.Empty, ArchivoTXT, GenericDataN.Item("Usuario").ToString)

                            End Select
                            SetNewMensaje(GenericBitacora, 3, True, "Enviando por mail ¡termine Ulo¡.")
                            ' DraroTro_To_Facturak rows get the seven-entry list; any other mode
                            ' gets the operation and comprobante objects instead.
                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                ListOfErrores = New List(Of String)
                                ListOfErrores.Add(GenericDataN.Item("Usuario").ToString)
                                ListOfErrores.Add(GenericComprobante.UUID)
                                ListOfErrores.Add(GenericComprobante.FolioSeries)
                                ListOfErrores.Add(GenericComprobante.FolioNumber)
                                ListOfErrores.Add("GENERACION")
                                ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", "DOCUMENTO GENERADO CORRECTAMENTE."))
                                ListOfErrores.Add(GenericComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                            Else
                                ExecuteFeedBackProcess(operacionGenerica, GenericComprobante, Nothing)
                            End If

                            'caso de exito.
                            operacionGenerica.IsError = False
                            operacionGenerica.FacturakProcesado = True
                            operacionGenerica.FacturakErrorMessage = String.Empty
                            cadena = String.Empty
                            ' Describes the print rule when the comprobante has one. Otherwise
                            ' cadena stays empty and the log text has no print part.
                            If Not GenericComprobante.PrintRule Is Nothing Then
                                cadena = String.Format("resultado impresion predeterminada : {0}; {1}", GenericComprobante.PrintRule.Nombre.Trim, GenericComprobante.PrintRule.PrinterName.Trim)
                            End If
                            ' InStr returns 0 when "_LIMITE" is absent, so the note about the
                            ' stamp restriction is added only for control numbers that contain
                            ' that text.
                            SetNewMensaje(GenericBitacora, 888, False, String.Format("Obtenido informacion completa {0}{1}", cadena, IIf(InStr(GenericComprobante.NumeroControl, "_LIMITE") <> 0, " Falta timbrar por restriccion de timbres", String.Empty)))

                            'CASO DE ERROR.
                        Catch ex As Exception
                            ' Only DraroTro_To_Facturak rows get feedback from here. The Nothing
                            ' check covers a failure before any company was ever resolved.
                            If gSystemConfig IsNot Nothing AndAlso gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                ' The cleanup here matches the one in the stamping Catch, so the
                                ' same message produces the same description in both places.
                                ErrorMessage = ex.Message.ToString.Replace("<|||>", String.Empty).Replace("---- Inicio ----", String.Empty).Replace("---- Fin ----", String.Empty).Replace("El tipo de relacion no aplica para la sustitucion de folios fiscales anteriores  . El CFDI relacionado no es Valido.", String.Empty).Replace("El Receptor del CFDI no se encuentra en la lista de Listados Publicados para tareas de Persona Fisica o Moral. Con actividad cancelada por ACREEDORES DIVERSOS.", String.Empty).Replace("El CFDI Origen no cumple con la estructura del encabezado de comprobante o no contiene el nodo y/o elemento Conceptos.", String.Empty).Replace("El CFDI no cumple con la descripcion de la clave cfscfd.xslt.", String.Empty).Replace("El RFC del Emisor esta repetido en el Archivo dentro del Mismo .text.", String.Empty).Replace("El RFC Emisor no cumple con el formato.", String.Empty).Replace("El RFC de la operacion no se encuentra en la lista RFC dentro del medio de defensa para no llevar acabo facturas globales.", String.Empty).Replace("La version SAT de la cadena original y del certificado no son validas.", String.Empty).Replace("El Codigo Postal no es valido para le tarea de Persona Fisica o Moral.", String.Empty).Replace("El RFC del Receptor del CFDI no se encuentra dentro de la lista de Listados Publicados para tareas de Persona Fisica o Moral por VENDEDOR NO COMERCIAL.", String.Empty)
                                Dim folioSerie As String = String.Empty
                                Dim folioNumber As String = String.Empty
                                Dim uuid As String = String.Empty
                                Dim FechaTimbrado As String = String.Empty

                                ' Before stamping, GenericComprobante is the object created at the
                                ' start of the row, so the list carries whatever its UUID, date,
                                ' series and folio hold. After a stamp or a lookup, it carries the
                                ' values of that comprobante.
                                If Not GenericComprobante Is Nothing Then
                                    If Not String.IsNullOrEmpty(GenericComprobante.UUID) Then uuid = GenericComprobante.UUID
                                    If Not String.IsNullOrEmpty(GenericComprobante.FechaTimbrado) Then FechaTimbrado = GenericComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm")
                                    If Not String.IsNullOrEmpty(GenericComprobante.FolioSeries) Then folioSerie = GenericComprobante.FolioSeries
                                    If Not String.IsNullOrEmpty(GenericComprobante.FolioNumber) Then folioNumber = GenericComprobante.FolioNumber
                                End If
                                ListOfErrores = New List(Of String)
                                ListOfErrores.Add((GenericDataN.Item("Usuario").ToString))
                                ListOfErrores.Add(uuid)
                                ListOfErrores.Add(folioSerie)
                                ListOfErrores.Add(folioNumber)
                                ListOfErrores.Add("CREAR CFD")
                                ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", ErrorMessage))
                                ListOfErrores.Add(FechaTimbrado)
                                ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                            End If
                            ' ErrorDetalle joins operacionGenerica.Id, FolioSerie and
                            ' NumeroControl. It becomes the detail of the wrapping CoreException
                            ' and the first argument of the error mail.
                            ErrorDetalle = String.Concat("Nombre de la Base.- ", operacionGenerica.Id, ". Prefijo.- ", operacionGenerica.FolioSerie, ". No. de Control.- ", operacionGenerica.NumeroControl)
                            ' The exception is wrapped only when the operation is not yet flagged
                            ' as an error. The new CoreException is built from the message and
                            ' ErrorDetalle only, so later code sees neither the original type nor
                            ' its stack.
                            If Not operacionGenerica.IsError Then
                                ex = New CoreException(ex.Message, ErrorDetalle)
                            End If
                            ' The row is marked processed even though it failed, and the message
                            ' is kept in FacturakErrorMessage. The write-back after the Try stores
                            ' these flags.
                            operacionGenerica.IsError = True
                            SetNewMensaje(GenericBitacora, 999, True, ex.Message)
                            operacionGenerica.FacturakProcesado = True

                            operacionGenerica.IsError = True
                            operacionGenerica.FacturakErrorMessage = ex.Message
                            ' Both CoreException routines run inside this Catch with no Try of
                            ' their own. An exception from either one leaves the row loop and
                            ' reaches the outer Catch, which ends the method.
                            CoreException.CoreException_MoverArchivosProcesados_AError(operacionGenerica)
                            CoreException.CoreException_EnviarCorreoError(ErrorDetalle, ex.Message)

                        End Try

                        'casos generales.
                        Try
                            ' Runs for every invoice row that did not Continue For, whether it
                            ' succeeded or failed. If the full update throws, SimpleUpdate with
                            ' just the Id is the fallback, and the error goes to the row's log.
                            InvoiceDAO.UpdateFeedBackInfo(operacionGenerica)
                        Catch ex As Exception
                            InvoiceDAO.SimpleUpdate(operacionGenerica.Id)
                            SetNewMensaje(GenericBitacora, 999, True, ex.Message)
                        End Try
                    Next

#Region "GENERACION DE PAGOS"

                    ' The interface configuration is reloaded on every pass. Only its SavePrepago
                    ' flag is read, in the payment row handler.
                    Dim eBookConfigBALI As New CLS_ConfiguracionBAL
                    eBookConfigObj = New CLS_ConfiguracionInfo
                    eBookConfigObj = eBookConfigBALI.LoadConfiguracionInterfase
                    Dim procesopagofac2pag As Boolean
                    ' These flags, ConfigCuentaPago and FileNameTXT are reset once per pass,
                    ' before the first payment row, and not before each row.
                    CotROPagos = False
                    seCanceloFact = False
                    SupPolizaCXCCancelo = String.Empty
                    ConfigCuentaPago = Nothing
                    FileNameTXT = String.Empty

                    Dim GenericHeaderPagoCP As DataTable
                    ' A second DAO on the interface connection lists the pending payment rows. Its
                    ' FacturakConnectionString is switched for each payment row, as InvoiceDAO's
                    ' is for invoices.
                    Dim GenericConnPago As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                    GenericHeaderPagoCP = GenericConnPago.GetInvoicesToProcessPago()

                    ' A Nothing table, or one without rows, skips the payment phase for this pass.
                    If GenericHeaderPagoCP IsNot Nothing AndAlso GenericHeaderPagoCP.Rows.Count > 0 Then

                        For Each GenericDataPCPj As DataRow In GenericHeaderPagoCP.Rows

                            ' Fresh objects for each payment row. IdRegistroCancel stays 0 unless
                            ' the row gets as far as the second operation save, and it is the
                            ' value the handler passes to SavePrePago.
                            ListOfPagos = New List(Of CLS_Pago)
                            RecepPagBAL = New CLS_RecepcionPagosBAL()
                            infoOperacionPago = New CLS_OperacionInfo
                            Dim operacionBALPago As New CLS_OperacionBAL
                            Dim IdRegistroCancel As Integer = 0
                            Dim IdRegistro As Integer = 0
                            Try

                                ' Same company switch as for invoices, through
                                ' GetCompanyFacturakDatabasePago. With no match the row fails
                                ' without any DraroTro_To_Facturak feedback, because gSystemConfig
                                ' is Nothing when the handler checks it.
                                gSystemConfig = GetCompanyFacturakDatabasePago(GenericDataPCPj, ListConfig)
                                If Not gSystemConfig Is Nothing Then
                                    LORVAVEX.EVRERA.[GLOBAL].CONFIG.DbSystem = gSystemConfig.FacturakDatabase
                                    cachedProjectID = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
                                    GenericConnPago.FacturakConnectionString = cachedProjectID

                                Else
                                    ' sin config multiempresa.
                                    Throw New Exception("Base de datos no se encuentra definidad en el parametro FacknetDbCatalog de la tabla de Configuraciones.")
                                End If

                                ' Both BALs are bound to the row's company connection string.
                                ' gGeneralConfig is replaced with that company's configuration
                                ' before any check reads it.
                                RecepPagBAL = New CLS_RecepcionPagosBAL() With {.ConnectionString = cachedProjectID}
                                Dim ConfigBALE As New CLS_GeneralConfigBAL() With {.ConnectionString = cachedProjectID}

                                gGeneralConfig = ConfigBALE.LoadGeneralConfiguracion
                                ' Payment rows require CFD version 4.0. Any other version fails
                                ' the row, and the message shows the RfcEmisor column.
                                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.Ver40 Then
                                    Throw New Exception(String.Format("La version del eBook no es 4.0. No se pueden procesar pagos Id DraroTro : {0}", GenericDataPCPj.Item("RfcEmisor")))
                                End If
                                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.Ver40 Then
                                    Continue For
                                End If
                                ' OrElse keeps the comparison with "C" from running on a DBNull
                                ' Estatus. A null Estatus, or any value other than "C", builds and
                                ' stamps a payment, while "C" cancels one.
                                If IsDBNull(GenericDataPCPj.Item("Estatus")) OrElse GenericDataPCPj.Item("Estatus") <> "C" Then
                                    ' Payment complements use the company's SeriePAGDefault
                                    ' series, not a series taken from the row.
                                    Dim serie As String = gGeneralConfig.SeriePAGDefault
                                    operacionGenerica = New CLS_InterfaseGenericOperationInfo
                                    pagoInfo = New CLS_Pago
                                    ClienteInfo = New CLS_ClienteInfo
                                    Dim ProductosInfo As New CLS_ProductoInfo
                                    SucursalInfo = New CLS_SurcursalInfo
                                    SucursalDAO = New CLS_SucursalDAO
                                    Dim OperacionDAO As New CLS_OperacionDAO
                                    serieInfoPago = New CLS_SerieInfo
                                    Dim serieBALPago7 As New CLS_SerieBAL
                                    ClienteID = 0

                                    ' The row fails only when it has no CuentaContable and
                                    ' VerificaCtaContable("CuentaPago") also returns nothing. And
                                    ' evaluates both sides, so VerificaCtaContable runs for every
                                    ' row.
                                    If IsDBNull(GenericDataPCPj.Item("CuentaContable")) And String.IsNullOrEmpty(New CLS_RecepcionPagosDAO().VerificaCtaContable("CuentaPago")) Then
                                        Throw New Exception("La Cuenta Contable de la Compañia no esta relacionada en el eBook.")
                                    End If

                                    ' IIf evaluates both branches before choosing, so each
                                    ' fallback expression runs even when the column has a value.
                                    ' For CuentaPago, this means VerificaCtaContable is called
                                    ' again on every row.
                                    pagoInfo.Id = IIf(Not IsDBNull(GenericDataPCPj.Item("IdDraroTro")), GenericDataPCPj.Item("IdDraroTro"), String.Empty)
                                    pagoInfo.CuentaPago = IIf(Not IsDBNull(GenericDataPCPj.Item("CuentaContable")), GenericDataPCPj.Item("CuentaContable"), New CLS_RecepcionPagosDAO().VerificaCtaContable("CuentaPago"))
                                    pagoInfo.RFC = IIf(Not IsDBNull(GenericDataPCPj.Item("RFC")), GenericDataPCPj.Item("RFC"), String.Empty)
                                    ' The If operator evaluates only the branch it picks. The
                                    ' payment date is stored as text in yyyy-MM-dd HH:mm form,
                                    ' with the current time used when Fecha is null.
                                    pagoInfo.FechaPago = If(Not IsDBNull(GenericDataPCPj.Item("Fecha")), Convert.ToDateTime(GenericDataPCPj.Item("Fecha")).ToString("yyyy-MM-dd HH:mm"), DateTime.Now.ToString("yyyy-MM-dd HH:mm"))
                                    pagoInfo.NoDeControl = IIf(Not IsDBNull(GenericDataPCPj.Item("NoControl")), GenericDataPCPj.Item("NoControl").ToString, String.Empty)
                                    infoOperacionPago.Receptor.Email = IIf(Not IsDBNull(GenericDataPCPj.Item("Correo")), GenericDataPCPj.Item("Correo"), String.Empty)
                                    ConfigCuentaPago = infoOperacionPago.Receptor.Email
                                    ' FileNameTXT keeps the Usuario column. The row handler reads
                                    ' it again when it records a failure.
                                    FileNameTXT = IIf(Not IsDBNull(GenericDataPCPj.Item("Usuario")), GenericDataPCPj.Item("Usuario"), String.Empty)
                                    operacionGenerica.Id = pagoInfo.Id
                                    operacionGenerica.RfcEmisor = IIf(Not IsDBNull(GenericDataPCPj.Item("RfcEmisor")), GenericDataPCPj.Item("RfcEmisor"), pagoInfo.RFC)
                                    operacionGenerica.Serie.Serie = serie
                                    operacionGenerica.FechaFactura = pagoInfo.FechaPago
                                    operacionGenerica.NumeroControl = IIf(Not IsDBNull(GenericDataPCPj.Item("NoControl")), GenericDataPCPj.Item("NoControl").ToString.Trim, String.Empty)
                                    operacionGenerica.FolioSerie = serie
                                    ' Null or False gives 0 and anything else gives 1, and that
                                    ' number is stored in esEditable. Editable rows are saved as a
                                    ' pre-payment and printed instead of being stamped.
                                    operacionGenerica.esEditable = IIf(IsDBNull(GenericDataPCPj.Item("Editable")) OrElse GenericDataPCPj.Item("Editable") = False, 0, 1)
                                    GenericBitacora = SetNewMensaje(operacionGenerica, 0, False, "Proceso de Copiador de archivos.")

                                    If Not IsNothing(gGeneralConfig) Then
                                        ' A company without a positive IdSINFProject fails here,
                                        ' before any payment lookup, with an INFO DE CONEXION
                                        ' entry in DraroTro_To_Facturak mode.
                                        If gGeneralConfig.IdSINFProject <= 0 Then

                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                LstOfErrorMessage = New List(Of String)
                                                LstOfErrorMessage.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                LstOfErrorMessage.Add(String.Empty)
                                                LstOfErrorMessage.Add(operacionGenerica.Serie.Serie)
                                                LstOfErrorMessage.Add(String.Empty)
                                                LstOfErrorMessage.Add("INFO DE CONEXION")
                                                LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", "La configuración de ProjectSinf deberá venir en la tabla T_Configuraciones En el Sistema eBook CFDI 4.0 parametro SinfProject."))
                                                LstOfErrorMessage.Add(String.Empty)
                                                ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessage)
                                            End If
                                            Throw New Exception("La configuración de ProjectSinf deberá venir en la tabla T_Configuraciones En el Sistema eBook CFDI 4.0 parametro SinfProject.")
                                        End If
                                    Else
                                        Throw New Exception("La configuración Del CFDI deberá venir en la tabla T_Configuraciones En el Sistema eBook CFDI 4.0")
                                    End If

                                    ' The payment goes on only when GetInvoiceProcessedFAC2PAG
                                    ' returns True for the row's id and company connection string.
                                    ' Otherwise the row is logged, reported and rejected.
                                    procesopagofac2pag = GenericConnPago.GetInvoiceProcessedFAC2PAG(pagoInfo.Id, cachedProjectID)
                                    If procesopagofac2pag = False Then
                                        SetNewMensaje(GenericBitacora, 999, True, "La factura o factura de traslado no ha sido timbrado. Verifique la consola de importación InvoicesV33 y procese los CFDIs de tipo Factura o Factura de Traslado.")
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            LstOfErrorMessageAux = New List(Of String)
                                            LstOfErrorMessageAux.Add((GenericDataPCPj.Item("Usuario").ToString))
                                            LstOfErrorMessageAux.Add(String.Empty)
                                            LstOfErrorMessageAux.Add(operacionGenerica.Serie.Serie)
                                            LstOfErrorMessageAux.Add(String.Empty)
                                            LstOfErrorMessageAux.Add("GENERACION de PREFACTURA")
                                            LstOfErrorMessageAux.Add(String.Format("{0}{1}", "Desc. del error", "La factura o factura de traslado no ha sido timbrado. Verifique la consola de importación InvoicesV33 y procese los CFDIs de tipo Factura o Factura de Traslado."))
                                            LstOfErrorMessageAux.Add(String.Empty)
                                            ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessageAux)
                                        End If
                                        Throw New Exception("La factura o factura de traslado no ha sido timbrado. Verifique la consola de importación InvoicesV33 y procese los CFDIs de tipo Factura o Factura de Traslado.")
                                    End If

                                    SetNewMensaje(GenericBitacora, 888, True, "Generandolas Carpetas.")
                                    ' Both reads go through InvoiceDAO, the invoice-phase DAO of
                                    ' this same pass. The header lookup replaces pagoInfo, and the
                                    ' related documents are then loaded by its Id.
                                    pagoInfo = InvoiceDAO.GetGenericSQLOperationPago(pagoInfo)
                                    pagoInfo.Documentos = InvoiceDAO.GetGenericSQLOperationPagoDetail(pagoInfo.Id)
                                    ' The ten Observaciones and ten ExtraNumerico values, the
                                    ' relation data and the client id are copied from the payment
                                    ' header into operacionGenerica. SetValuesToOperation later
                                    ' turns that object into infoOperacionPago.
                                    operacionGenerica.Observaciones1 = pagoInfo.Observaciones
                                    operacionGenerica.Observaciones2 = pagoInfo.Observaciones2
                                    operacionGenerica.Observaciones3 = pagoInfo.Observaciones3
                                    operacionGenerica.Observaciones4 = pagoInfo.Observaciones4
                                    operacionGenerica.Observaciones5 = pagoInfo.Observaciones5
                                    operacionGenerica.Observaciones6 = pagoInfo.Observaciones6
                                    operacionGenerica.Observaciones7 = pagoInfo.Observaciones7
                                    operacionGenerica.Observaciones8 = pagoInfo.Observaciones8
                                    operacionGenerica.Observaciones9 = pagoInfo.Observaciones9
                                    operacionGenerica.Observaciones10 = pagoInfo.Observaciones10
                                    operacionGenerica.ExtraNumerico1 = pagoInfo.Extranumerico
                                    operacionGenerica.ExtraNumerico2 = pagoInfo.Extranumerico2
                                    operacionGenerica.ExtraNumerico3 = pagoInfo.Extranumerico3
                                    operacionGenerica.ExtraNumerico4 = pagoInfo.Extranumerico4
                                    operacionGenerica.ExtraNumerico5 = pagoInfo.Extranumerico5
                                    operacionGenerica.ExtraNumerico6 = pagoInfo.Extranumerico6
                                    operacionGenerica.ExtraNumerico7 = pagoInfo.Extranumerico7
                                    operacionGenerica.ExtraNumerico8 = pagoInfo.Extranumerico8
                                    operacionGenerica.ExtraNumerico9 = pagoInfo.Extranumerico9
                                    operacionGenerica.ExtraNumerico10 = pagoInfo.Extranumerico10
                                    operacionGenerica.TipoRelacionCFDIRelacionado = pagoInfo.TipoRelacionCFDIRelacionado

                                    operacionGenerica.UUIDCFDIRelacionado = pagoInfo.UUIDCFDIRelacionado

                                    operacionGenerica.IDCliente = pagoInfo.IDCliente
                                    infoOperacionPago.NumeroControl = GenericDataPCPj.Item("NoControl").ToString.Trim

                                    infoOperacionPago.Receptor.Rfc = pagoInfo.RFC
                                    ' Editable rows leave the operation flagged as not generated,
                                    ' and all others as generated.
                                    If operacionGenerica.esEditable Then
                                        infoOperacionPago.IsGenerated = False
                                    Else
                                        infoOperacionPago.IsGenerated = True
                                    End If
                                    ' ASIGNA RECEPTOR.
                                    If operacionGenerica.IDCliente = 0 Then
                                        ' Same client lookup as for invoices. A hit also stores
                                        ' the id in ClienteID, which later overrides IDCliente on
                                        ' both payment saves.
                                        ClienteInfo = ClienteBAL.GetClienteByRfc(infoOperacionPago.Receptor.Rfc)
                                        If Not ClienteInfo Is Nothing Then
                                            infoOperacionPago.IDCliente = ClienteInfo.Id
                                            operacionGenerica.IDCliente = ClienteInfo.Id
                                            ClienteID = ClienteInfo.Id
                                        End If
                                    Else
                                        ClienteInfo = ClienteBAL.GetClienteByRfcClave(infoOperacionPago.Receptor.Rfc, operacionGenerica.IDCliente)
                                        If Not ClienteInfo Is Nothing Then
                                            infoOperacionPago.IDCliente = ClienteInfo.Id
                                            operacionGenerica.IDCliente = ClienteInfo.Id
                                            ClienteID = ClienteInfo.Id
                                        End If
                                    End If

                                    ' Unlike the invoice path, a missing client is caught here,
                                    ' before any operation is saved for the payment.
                                    If ClienteInfo Is Nothing Then
                                        SetNewMensaje(GenericBitacora, 999, True, "El cliente no existe darlo de alta para poder contabilizar.")
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ListOfErrores = New List(Of String)
                                            ListOfErrores.Add((GenericDataPCPj.Item("Usuario").ToString))
                                            ListOfErrores.Add(String.Empty)
                                            ListOfErrores.Add(operacionGenerica.Serie.Serie)
                                            ListOfErrores.Add(String.Empty)
                                            ListOfErrores.Add("CLIENTE")
                                            ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", "CLIENTE No existe."))
                                            ListOfErrores.Add(String.Empty)
                                            ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                                        End If
                                        Throw New Exception("El cliente no existe darlo de alta para poder contabilizar.")
                                    End If
                                    'Creando Cuenta Contable para el Cliente
                                    If String.IsNullOrEmpty(ClienteInfo.CveCtaContable) Then
                                        ' A client without an account key gets
                                        ' CreateCuentaContable with kind "C" before the payment is
                                        ' booked.
                                        CreateCuentaContable("C", ClienteInfo.Id)
                                    End If

                                    'Creando Cuentas Contables con los Documentos Relacionados
                                    If pagoInfo.Documentos.Count > 0 Then
                                        Dim Row() As DataRow = Nothing
                                        Dim ProductosTabla As DataTable = Nothing
                                        ProductosTabla = CLS_ProductoBAL.cxc_ObtenProductosSinCuenta()
                                        For Cont As Integer = 0 To pagoInfo.Documentos.Count - 1
                                            Dim dt_FolioSerie As DataTable = GenericConnPago.GetCveProdPagoDET(pagoInfo.Id, pagoInfo.Documentos(Cont).Serie, cachedProjectID)

                                            If dt_FolioSerie IsNot Nothing AndAlso dt_FolioSerie.Rows.Count > 0 Then
                                                For Each Data As DataRow In dt_FolioSerie.Rows
                                                    ' Same quoted filter as for invoices: cve_prod
                                                    ' goes in as a string literal.
                                                    Row = ProductosTabla.Select(String.Concat("clave = '", CStr(Data.Item("cve_prod")).Replace("'", "''"), "' "))
                                                    If Not IsNothing(Row) AndAlso Row.Length > 0 Then
                                                        CreateCuentaContable("P", CInt(Data.Item("IdDraroTro")))
                                                    End If
                                                Next
                                            End If

                                        Next
                                    End If

                                    SetNewMensaje(GenericBitacora, 888, True, CLS_RecepcionPagosDAO.strAdovProject)

                                    ' IdSINFProject is positive here, because non-positive values
                                    ' were rejected earlier in the row and gGeneralConfig has not
                                    ' changed since. So gSinfConnectionString is refreshed for
                                    ' every payment row.
                                    If gGeneralConfig.IdSINFProject > 0 Then
                                        gSinfConnectionString = MOD_Funciones.GetSinfConnectionString()
                                    Else
                                        If Not String.IsNullOrEmpty(GetSatelliteAlert("Alertas")) Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                ListOfErrorMessage2 = New List(Of String)
                                                ListOfErrorMessage2.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                ListOfErrorMessage2.Add(String.Empty)
                                                ListOfErrorMessage2.Add(operacionGenerica.Serie.Serie)
                                                ListOfErrorMessage2.Add(String.Empty)
                                                ListOfErrorMessage2.Add("SINF-DAT")
                                                ListOfErrorMessage2.Add(String.Format("{0}{1}", "Desc. del error", CLS_RecepcionPagosDAO.strAdovProject))
                                                ListOfErrorMessage2.Add(String.Empty)
                                                ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrorMessage2)
                                            End If
                                            Throw New Exception(CLS_RecepcionPagosDAO.strAdovProject)
                                        End If
                                    End If
                                    ' SE CREA INFO DE OPERACION.
                                    GenericDataArr = operacionGenerica.Serie
                                    ' GenericDataArr is replaced with the full series record of
                                    ' the default payment series. It becomes the series of the
                                    ' saved payment operation.
                                    GenericDataArr = serieBALPago7.GetSeriesBySerie(GenericDataArr.Serie)
                                    ' counter walks pagoInfo.Documentos in step with the For Each.
                                    ' It grows only after a document's lookup succeeds, and every
                                    ' failure throws, so it always equals the current document's
                                    ' index when that document is updated.
                                    Dim counter As Integer = 0
                                    Dim MontoP As Double = 0
                                    For Each documento As CLS_DoctoRelacionado In pagoInfo.Documentos
                                        ' Each related document's series must exist in the
                                        ' company's catalogue. A missing one fails the row, and
                                        ' the thrown message ends with the series text.
                                        serieInfoPago = serieBALPago7.GetSeriesBySerie(documento.Serie)
                                        If serieInfoPago Is Nothing Then

                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                listOfErrores2 = New List(Of String)
                                                listOfErrores2.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                listOfErrores2.Add(String.Empty)
                                                listOfErrores2.Add(operacionGenerica.Serie.Serie)
                                                listOfErrores2.Add(String.Empty)
                                                listOfErrores2.Add(CLS_FoliosSeriesDAO.strLoadSerie)
                                                listOfErrores2.Add(String.Format("{0}{1}", "Desc. del error", CLS_RecepcionPagosDAO.Strseriedocumento))
                                                listOfErrores2.Add(String.Empty)
                                                ExecuteFeedBackProcess(Nothing, Nothing, listOfErrores2)
                                            End If
                                            Throw New Exception(CLS_RecepcionPagosDAO.Strseriedocumento & documento.Serie)

                                        End If
                                        If Not String.IsNullOrWhiteSpace(documento.IdDocumento) Then
                                            ' A document with an IdDocumento is looked up by that
                                            ' id. Positions 5 and 6 of the returned list fill its
                                            ' ResidenciaFiscal and NumRegIdTrib, and a non-empty
                                            ' position 8 is appended to NumeroOrden. For example,
                                            ' an empty NumeroOrden followed by values A and B
                                            ' gives "A, B".
                                            listResidenciaFiscal = GetRfcClienteAndImpAntec(documento.IdDocumento, CStr(serieInfoPago.BookId), serieInfoPago.Serie, cachedProjectID)
                                            pagoInfo.Documentos(counter).ResidenciaFiscal = listResidenciaFiscal.Item(5)
                                            pagoInfo.Documentos(counter).NumRegIdTrib = listResidenciaFiscal.Item(6)
                                            If Not String.IsNullOrEmpty(listResidenciaFiscal.Item(8)) Then
                                                operacionGenerica.NumeroOrden += IIf(String.IsNullOrEmpty(operacionGenerica.NumeroOrden), listResidenciaFiscal.Item(8),
                                                                             String.Concat(", ", listResidenciaFiscal.Item(8)))
                                            End If
                                            counter += 1
                                        Else ' FACTURA TIMBRADA MAS TARDE.

                                            ' A document without an IdDocumento is looked up by
                                            ' its control number instead, and position 2 of the
                                            ' list supplies the IdDocumento. An empty one means
                                            ' the invoice has not been generated yet, which fails
                                            ' the row.
                                            listResidenciaFiscal = GetIdFacturaNumCteAndImpAntecByControl(documento.NoControl, CStr(serieInfoPago.BookId), serieInfoPago.Serie, cachedProjectID)
                                            pagoInfo.Documentos(counter).IdDocumento = listResidenciaFiscal.Item(2)
                                            pagoInfo.Documentos(counter).ResidenciaFiscal = listResidenciaFiscal.Item(5)
                                            pagoInfo.Documentos(counter).NumRegIdTrib = listResidenciaFiscal.Item(6)
                                            If Not String.IsNullOrEmpty(listResidenciaFiscal.Item(8)) Then
                                                operacionGenerica.NumeroOrden += IIf(String.IsNullOrEmpty(operacionGenerica.NumeroOrden), listResidenciaFiscal.Item(8),
                                                                             String.Concat(", ", listResidenciaFiscal.Item(8)))
                                            End If
                                            If pagoInfo.Documentos(counter).IdDocumento = String.Empty Then

                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    listOfErrores2 = New List(Of String)
                                                    listOfErrores2.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                    listOfErrores2.Add(String.Empty)
                                                    listOfErrores2.Add(operacionGenerica.Serie.Serie)
                                                    listOfErrores2.Add(String.Empty)
                                                    listOfErrores2.Add(CLS_FoliosSeriesDAO.strIdDoctoRelacionado)
                                                    listOfErrores2.Add(String.Format("{0}{1}", "Desc. del error", CLS_RecepcionPagosDAO.strllenado))
                                                    listOfErrores2.Add(String.Empty)
                                                    ExecuteFeedBackProcess(Nothing, Nothing, listOfErrores2)
                                                End If
                                                Throw New Exception(String.Format("Aun no se genera la factura con No.Control: {0}", documento.NoControl))

                                            Else
                                                counter += 1
                                            End If
                                        End If

                                        ' GetImpPagado receives list positions 2 and 4, and
                                        ' position 7 as a Decimal. The result is added to MontoP
                                        ' and must be above zero. Position 7 goes through CDec,
                                        ' which follows the thread's es-MX culture.
                                        Dim r As Double = System.Convert.ToDouble(GetImpPagado(listResidenciaFiscal(2), listResidenciaFiscal(4), CDec(listResidenciaFiscal(7))))

                                        MontoP = MontoP + r
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            ' In DraroTro_To_Facturak mode the captured paid
                                            ' amount, previous balance, remaining balance and
                                            ' installment number are checked. Any non-empty text
                                            ' returned is the error reported.
                                            Dim ErrorLimitesDoc As String = GetImporteDoctoPago(listResidenciaFiscal(2), CDec(listResidenciaFiscal(7)), CDec(documento.ImpPagado), CDec(documento.ImpSaldoAnt), CDec(documento.ImpSaldoInsoluto), CInt(documento.NumParcialidad))
                                            ' Any non-empty text from GetImporteDoctoPago rejects
                                            ' the row. That text becomes both the feedback
                                            ' description and the exception message.
                                            If Not String.IsNullOrEmpty(ErrorLimitesDoc) Then
                                                listOfErrores2 = New List(Of String)
                                                listOfErrores2.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                listOfErrores2.Add(String.Empty)
                                                listOfErrores2.Add(operacionGenerica.Serie.Serie)
                                                listOfErrores2.Add(String.Empty)
                                                listOfErrores2.Add(CLS_FoliosSeriesDAO.strlosdatosInter)
                                                listOfErrores2.Add(String.Format("{0}{1}", "Desc. del error", ErrorLimitesDoc))
                                                listOfErrores2.Add(String.Empty)
                                                ExecuteFeedBackProcess(Nothing, Nothing, listOfErrores2)
                                                Throw New Exception(ErrorLimitesDoc)
                                            End If
                                        End If
                                        ' A result of 0 or less fails the row. The message shows
                                        ' the client's account key, list position 3 and the
                                        ' result, and a result of 0 gives "Monto de saldo insoluto
                                        ' 0. " at its end.
                                        If r <= 0 Then
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                listOfErrores2 = New List(Of String)
                                                listOfErrores2.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                listOfErrores2.Add(String.Empty)
                                                listOfErrores2.Add(operacionGenerica.Serie.Serie)
                                                listOfErrores2.Add(String.Empty)
                                                listOfErrores2.Add(CLS_FoliosSeriesDAO.strSaldoInstolu)
                                                listOfErrores2.Add(String.Format("{0}{1}", "Desc. del error", CLS_RecepcionPagosDAO.getSaldoInsolu))
                                                listOfErrores2.Add(String.Empty)
                                                ExecuteFeedBackProcess(Nothing, Nothing, listOfErrores2)
                                            End If
                                            Throw New Exception(String.Format("La Cuenta {0} no posee saldo para aplicar el documento {1} Monto de saldo insoluto {2}. ", ClienteInfo.CveCtaContable, listResidenciaFiscal(3), r))
                                        End If

                                    Next

                                    ' The fiscal residence and tax id of the operation come from
                                    ' the first document only. A payment with no documents fails
                                    ' here with an index error, which reaches the row handler.
                                    operacionGenerica.ResidenciaFiscal = pagoInfo.Documentos(0).ResidenciaFiscal
                                    operacionGenerica.NumRegIdTrib = pagoInfo.Documentos(0).NumRegIdTrib

                                    SetNewMensaje(GenericBitacora, 1, False, "Agregando pago.")
                                    ' infoOperacionPago is built from operacionGenerica, IDCliente
                                    ' is forced to the client found above when there is one, and
                                    ' the header is saved under the default payment series. The
                                    ' returned id is restored after CreateOperacionPago replaces
                                    ' the object.
                                    SetValuesToOperation(operacionGenerica, infoOperacionPago)
                                    DbSystem = LORVAVEX.EVRERA.[GLOBAL].CONFIG.DbSystem
                                    If ClienteID > 0 Then
                                        infoOperacionPago.IDCliente = ClienteID
                                    End If

                                    IdRegistro = operacionBALPago.Save(GenericDataArr, infoOperacionPago)
                                    infoOperacionPago.Id = IdRegistro
                                    infoOperacionPago.Serie = GenericDataArr

                                    SetNewMensaje(GenericBitacora, 1, True, "Pago agregado.")
                                    'Metodo para obtener la operacion del pago para generar el comprobante
                                    SetNewMensaje(GenericBitacora, 888, False, CLS_RecepcionPagosDAO.strsegenpago)

                                    listOfOperations = New List(Of CLS_OperacionInfo)
                                    ' The stored operation is read back by the payment id on the
                                    ' interface connection. Only its first item is used, and it
                                    ' supplies the sucursal, postal code and receptor data for the
                                    ' payment.
                                    listOfOperations.Add(operacionBALPago.GetOperacionByComprobantePago(pagoInfo.Id, GenericSQLConnectionString))
                                    ListOfPagos.Add(pagoInfo)

                                    ' The operation's sucursal must exist. Its trimmed postal code
                                    ' becomes the ExpedidoEn postal code passed to
                                    ' CreateOperacionPago.
                                    SucursalInfo = SucursalDAO.GetSucursal(listOfOperations.Item(0).Sucursal.Id)

                                    If SucursalInfo Is Nothing Then

                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            LstOfErrorMessageAux = New List(Of String)
                                            LstOfErrorMessageAux.Add((GenericDataPCPj.Item("Usuario").ToString))
                                            LstOfErrorMessageAux.Add(String.Empty)
                                            LstOfErrorMessageAux.Add(operacionGenerica.Serie.Serie)
                                            LstOfErrorMessageAux.Add(String.Empty)
                                            LstOfErrorMessageAux.Add("SUCURSAL")
                                            LstOfErrorMessageAux.Add(String.Format("{0}{1}", "Desc. del error", CLS_RecepcionPagosDAO.strIdSucursal))
                                            LstOfErrorMessageAux.Add(String.Empty)
                                            ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessageAux)
                                        End If
                                        Throw New Exception(String.Format("Sucursal No Existe Favor de dar de alta con Id : {0}", listOfOperations.Item(0).Sucursal.Id))
                                    Else
                                        listOfOperations.Item(0).ExpedidoEn.CodigoPostal = SucursalInfo.CodigoPostal.ToString.Trim
                                    End If

                                    ' IIf turns Nothing or an empty value into String.Empty, so
                                    ' CreateOperacionPago receives strings for these three values.
                                    listOfOperations.Item(0).UsoCFDI = IIf(String.IsNullOrEmpty(ClienteInfo.UsoCFDI), String.Empty, ClienteInfo.UsoCFDI)
                                    listOfOperations.Item(0).ResidenciaFiscal = IIf(String.IsNullOrEmpty(operacionGenerica.ResidenciaFiscal), String.Empty, operacionGenerica.ResidenciaFiscal)
                                    listOfOperations.Item(0).NumRegIdTrib = IIf(String.IsNullOrEmpty(operacionGenerica.NumRegIdTrib), String.Empty, operacionGenerica.NumRegIdTrib)
                                    ' infoOperacionPago is replaced with the object
                                    ' CreateOperacionPago returns. The saved id and the client id
                                    ' are set again on it before the one-argument Save, whose
                                    ' result is kept in IdRegistroCancel.
                                    infoOperacionPago = RecepPagBAL.CreateOperacionPago(listOfOperations.Item(0).ExpedidoEn.CodigoPostal.ToString.Trim, listOfOperations.Item(0).Receptor.Rfc.ToString.Trim, listOfOperations.Item(0).Receptor.RazonSocial.ToString.Trim, listOfOperations.Item(0).ResidenciaFiscal, listOfOperations.Item(0).NumRegIdTrib, listOfOperations.Item(0).UUIDCFDIRelacionado.ToString.Trim, listOfOperations.Item(0).NumeroControl, listOfOperations.Item(0), String.Empty)
                                    infoOperacionPago.Id = IdRegistro
                                    If ClienteID > 0 Then
                                        infoOperacionPago.IDCliente = ClienteID
                                    End If
                                    IdRegistroCancel = operacionBALPago.Save(infoOperacionPago)

                                    Dim ComprobanteBALPago As New CLS_ComprobanteBAL
                                    Dim ComprobanteInfo10 As New CLS_ComprobanteInfo
                                    ' The first payment's Id is set to 0 before the conversion and
                                    ' the save. RecepPagBAL.Save later returns the id that
                                    ' replaces it.
                                    ListOfPagos.Item(0).Id = 0 ' new Pago

                                    If operacionGenerica.esEditable = False Then
                                        SetNewMensaje(GenericBitacora, 2, False, "Creando CFD pago.")

                                        Dim AddendaConfig As CLS_AddendaInfo = GetAddendaToOperacion(infoOperacionPago)

                                        Try
                                            ' The payment list is converted with
                                            ' ConvertPagotoCFDPago and stamped together with the
                                            ' operation and the addenda. Unlike invoices, there is
                                            ' no retry on "ePreTimbrado": any failure is reported
                                            ' and rethrown.
                                            ComprobanteInfo10 = RecepPagBAL.CreateCfdWithLorvavexLibrary2(infoOperacionPago, RecepPagBAL.ConvertPagotoCFDPago(ListOfPagos), AddendaConfig, Nothing)

                                        Catch ex As Exception

                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then

                                                ErrorMessageSequence = ex.Message.ToString.Replace("<|||>", String.Empty).Replace("---- Inicio ----", String.Empty).Replace("---- Fin ----", String.Empty).Replace("El tipo de relacion no aplica para la sustitucion de folios fiscales anteriores  . El CFDI relacionado no es Valido.", String.Empty).Replace("El Receptor del CFDI no se encuentra en la lista de Listados Publicados para tareas de Persona Fisica o Moral. Con actividad cancelada por ACREEDORES DIVERSOS.", String.Empty).Replace("El CFDI Origen no cumple con la estructura del encabezado de comprobante o no contiene el nodo y/o elemento Conceptos.", String.Empty).Replace("El CFDI no cumple con la descripcion de la clave cfscfd.xslt.", String.Empty).Replace("El RFC del Emisor esta repetido en el Archivo dentro del Mismo .text.", String.Empty).Replace("El RFC Emisor no cumple con el formato.", String.Empty).Replace("El RFC de la operacion no se encuentra en la lista RFC dentro del medio de defensa para no llevar acabo facturas globales.", String.Empty).Replace("La version SAT de la cadena original y del certificado no son validas.", String.Empty).Replace("El Codigo Postal no es valido para le tarea de Persona Fisica o Moral.", String.Empty).Replace("El RFC del Receptor del CFDI no se encuentra dentro de la lista de Listados Publicados para tareas de Persona Fisica o Moral por VENDEDOR NO COMERCIAL.", String.Empty)

                                                ListOfErrores = New List(Of String)
                                                ListOfErrores.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                ListOfErrores.Add(String.Empty)
                                                ListOfErrores.Add(operacionGenerica.Serie.Serie)
                                                ListOfErrores.Add(String.Empty)
                                                ListOfErrores.Add("CREAR CFD")
                                                ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", ErrorMessageSequence))
                                                ListOfErrores.Add(String.Empty)
                                                ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)
                                            End If
                                            ' As with invoices, DraroTro_To_Facturak rows get a
                                            ' second feedback entry from the row handler.
                                            Throw New Exception(ex.Message)
                                        End Try

                                        ' Set only after a successful stamp. seCanceloFact True,
                                        ' or a non-empty SupPolizaCXCCancelo, keeps the row
                                        ' handler from calling SavePrePago, and neither is reset
                                        ' until the next pass.
                                        seCanceloFact = True
                                        CotROPagos = False

                                        ' se actualiza estatus.
                                        SupPolizaCXCCancelo = ComprobanteInfo10.UUID
                                        infoOperacionPago.BookId = ComprobanteInfo10.OperationBookId
                                        SetNewMensaje(GenericBitacora, 2, True, CLS_RecepcionPagosDAO.Comprobara_Info)

                                        Dim daoo4 As New CLS_OperacionDAO() With {.ConnectionString = cachedProjectID}
                                        ' The operation is flagged as generated on the company
                                        ' database. The comprobante is then saved with the
                                        ' OperationType of its own series, which GetSeriesBySerie
                                        ' supplies from FolioSeries.
                                        daoo4.UpdateStatusGenerado(infoOperacionPago, String.Empty)
                                        Dim daoo5 As New CLS_ComprobanteBAL()
                                        daoo5.ConnectionString = cachedProjectID
                                        Dim sieegfc As New CLS_SerieInfo
                                        Dim SerieBAL10 As New CLS_SerieBAL
                                        sieegfc = SerieBAL10.GetSeriesBySerie(ComprobanteInfo10.FolioSeries)
                                        ComprobanteInfo10.OperationType = sieegfc.OperationType
                                        SetNewMensaje(GenericBitacora, 888, False, "Guardando Comprobante.")

                                        daoo5.Save(ComprobanteInfo10, Date.MinValue)

                                        'Ponemos el Folio al documento relacionado antes de generar la poliza de PAGO.
                                        serieInfoPago = serieBALPago7.GetSeriesBySerie(pagoInfo.Documentos(0).Serie)
                                        If String.IsNullOrWhiteSpace(pagoInfo.Documentos(0).Folio) Then
                                            pagoInfo.Documentos(0).Folio = GenericConnPago.GetFoliobyNoControl(CStr(serieInfoPago.BookId), pagoInfo.Documentos(0).NoControl, cachedProjectID)
                                        End If
                                        SetNewMensaje(GenericBitacora, 888, False, "Generando Poliza Contable Cxc...")
                                        ' The cxc policy for the payment is generated with False,
                                        ' while the cancellation path passes True. Its folio is
                                        ' stored on the operation by UpdateFolioPolizaCXC once the
                                        ' payment is saved.
                                        infoOperacionPago.cxcFolioPoliza = RecepPagBAL.GenerarPolizaPago(pagoInfo, False, ClienteID, Nothing)

                                        'SE GUARDA EL PAGO Y LA OPERACION.
                                        ListOfPagos.Item(0).Id = RecepPagBAL.Save(ListOfPagos)
                                        operacionBALPago.UpdateFolioPolizaCXC(infoOperacionPago, infoOperacionPago.IsCancelled)
                                        If ComprobanteInfo10 IsNot Nothing Then
                                            RecepPagBAL.UpdatePagoGen(ListOfPagos.Item(0), ComprobanteInfo10.Id, ComprobanteInfo10.ComprobanteBookId, infoOperacionPago.Id)
                                        End If
                                    Else 'PREPAGO
                                        ' Editable payment: SavePrePago gets 0 as its last
                                        ' argument and the operation is printed. Continue For
                                        ' skips the success part and the write-back after the Try.
                                        SavePrePago(operacionGenerica, InvoiceDAO, operacionBALPago, ListOfPagos, RecepPagBAL, infoOperacionPago, GenericBitacora, 0)
                                        operacionBALPago.PrintPrefactura(infoOperacionPago)
                                        Continue For
                                    End If

                                    operacionGenerica.IsError = False
                                    operacionGenerica.FacturakProcesado = True
                                    operacionGenerica.IsError = False
                                    operacionGenerica.FacturakErrorMessage = String.Empty
                                    'datos de generacion.
                                    operacionGenerica.FacturakFolio = ComprobanteInfo10.FolioNumber
                                    operacionGenerica.FacturakSerie = ComprobanteInfo10.FolioSeries
                                    operacionGenerica.FacturakSerieFolio = String.Concat(ComprobanteInfo10.FolioSeries, ComprobanteInfo10.FolioNumber)
                                    operacionGenerica.FacturakXml = ComprobanteInfo10.CFDXML
                                    operacionGenerica.FacturakUUID = ComprobanteInfo10.UUID
                                    ' The payment path stores the stamp date in
                                    ' FacturakFhaHoraCFD, while the invoice path stores
                                    ' InvoiceDate there.
                                    operacionGenerica.FacturakFhaHoraCFD = ComprobanteInfo10.FechaTimbrado
                                    SetNewMensaje(GenericBitacora, 3, False, "Enviando por mail...")
                                    ArchivoTXT = String.Empty

                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                        ArchivoTXT = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak.ToString
                                    End If

                                    ' Mailing is attempted when either the mail flag or the
                                    ' printer flag is set, but EnvioCorreoPago always gets the
                                    ' same boolean arguments. Any exception while building the
                                    ' address or sending is swallowed, so a mail failure does not
                                    ' fail the row.
                                    If gSystemConfig.AutomaticSendToMailPagos OrElse gSystemConfig.AutomaticSendToPrinterPagos Then
                                        Try
                                            Dim BookPago As New CLS_RecepcionPagosBAL

                                            Dim strMailEnvio As String = String.Empty
                                            strMailEnvio &= If(Not String.IsNullOrEmpty(ConfigCuentaPago), ConfigCuentaPago, String.Empty)
                                            ' DefaultMail is appended unless the address text
                                            ' already contains it or it is empty, with a comma
                                            ' only when an address is already present. Row address
                                            ' A and default B give "A,B", and no row address gives
                                            ' "B". An empty DefaultMail makes Contains return
                                            ' True, so nothing is added.
                                            strMailEnvio &= If(strMailEnvio.Contains(gSystemConfig.DefaultMail) = False, If(String.IsNullOrEmpty(gSystemConfig.DefaultMail) = False, If(String.IsNullOrEmpty(strMailEnvio) = False, String.Format(",{0}", gSystemConfig.DefaultMail), gSystemConfig.DefaultMail), String.Empty), String.Empty)

                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then

                                                ' In DraroTro_To_Facturak mode the enum name and the
                                                ' row's user go with the mail. Otherwise both are
                                                ' sent empty.
                                                BookPago.EnvioCorreoPago(ListOfPagos.Item(0).Id, strMailEnvio, True, False, False, ArchivoTXT, GenericDataPCPj.Item("Usuario").ToString)

                                            Else

                                                BookPago.EnvioCorreoPago(ListOfPagos.Item(0).Id, strMailEnvio, True, False, False, String.Empty, String.Empty)

                                            End If

                                        Catch ex As Exception
                                        End Try
                                    End If

                                    SetNewMensaje(GenericBitacora, 3, True, "Se envio por mail.")
                                    ' Same two feedback forms as for invoices: the seven-entry
                                    ' list in DraroTro_To_Facturak mode, or the operation and
                                    ' comprobante objects otherwise.
                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                        listOfErrores2 = New List(Of String)
                                        listOfErrores2.Add(GenericDataPCPj.Item("Usuario").ToString)
                                        listOfErrores2.Add(ComprobanteInfo10.UUID)
                                        listOfErrores2.Add(ComprobanteInfo10.FolioSeries)
                                        listOfErrores2.Add(ComprobanteInfo10.FolioNumber)
                                        listOfErrores2.Add("GENERACION")
                                        listOfErrores2.Add(String.Format("{0}{1}", "Desc. del error", "DOCUMENTO GENERADO CORRECTAMENTE."))
                                        listOfErrores2.Add(ComprobanteInfo10.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                        ExecuteFeedBackProcess(Nothing, Nothing, listOfErrores2)
                                    Else
                                        ExecuteFeedBackProcess(operacionGenerica, ComprobanteInfo10, Nothing)
                                    End If

                                    Try
                                        ' Guardata sending needs a general configuration with a
                                        ' positive Id and a positive IdGuardataProject. The
                                        ' connection string comes from GetSinfConnectionString
                                        ' into gGuardataConnectionString, and the payment is sent
                                        ' only when that string is not empty and automatic sending
                                        ' is on. Failures are pushed to the bitacora under the
                                        ' global user id and do not fail the row.
                                        If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.Id > 0 AndAlso gGeneralConfig.IdGuardataProject > 0 Then
                                            gGuardataConnectionString = MOD_Funciones.GetSinfConnectionString()
                                            If Not String.IsNullOrEmpty(gGuardataConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                                Dim oIoXMLBAL As New CLS_IoXMLBAL.CLS_Interface2GuardataCore
                                                oIoXMLBAL.Save_Pago("NP", gGuardataConnectionString, CStr(ListOfPagos.Item(0).Id), ComprobanteInfo10.UUID)
                                            End If

                                        End If
                                    Catch ex As Exception
                                        Dim BitacoraBAL As New CLS_Bitacora
                                        BitacoraBAL.PushBitacora(LORVAVEX.EVRERA.[GLOBAL].gUsuario.ID, CLS_BitacoraInfo.eType.eNasalib, ex.Message)
                                    End Try

                                    SetNewMensaje(GenericBitacora, 888, False, "Obtenido informacion completa")
                                Else ' INICIO DE CANCELACION DE PAGOS.
                                    ' Cancellation path: a new operacionGenerica is built from the
                                    ' row's IdDraroTro, the default payment series and the trimmed
                                    ' control number. The other row columns are read later, for
                                    ' pagoBAL.
                                    operacionGenerica = New CLS_InterfaseGenericOperationInfo
                                    Dim seCanceloError As Integer = 0
                                    Dim costoComprobante As New CLS_ComprobanteInfo

                                    Dim serieDelPago As String = gGeneralConfig.SeriePAGDefault
                                    Dim serieInfo As New CLS_SerieInfo
                                    Dim serieBal As New CLS_SerieBAL
                                    Dim ClienteIDCancelacion As Integer = 0
                                    Dim pagoBAL As New CLS_Pago()
                                    Dim comp4 As CLS_ComprobanteBAL
                                    Dim ClienteCancelacion As New CLS_ClienteInfo

                                    ' The default payment series is loaded first, and its BookId
                                    ' scopes the document-number search below.
                                    serieInfo = serieBal.GetSeriesBySerie(serieDelPago)

                                    operacionGenerica.Id = IIf(Not IsDBNull(GenericDataPCPj.Item("IdDraroTro")), GenericDataPCPj.Item("IdDraroTro"), String.Empty)
                                    operacionGenerica.Serie.Serie = serieInfo.Serie
                                    operacionGenerica.NumeroControl = GenericDataPCPj.Item("NoControl").ToString.Trim

                                    operacionGenerica.FacturakFileNameTXT = IIf(Not IsDBNull(GenericDataPCPj.Item("Usuario")), GenericDataPCPj.Item("Usuario"), String.Empty)

                                    GenericBitacora = SetNewMensaje(operacionGenerica, 0, False, "Proceso de Copiador de archivos.")

                                    Dim recepPago As New CLS_RecepcionPagosBAL
                                    ' GetNumDocByNoControl returns "0" when no payment document
                                    ' matches the control number in that book. That case fails
                                    ' with strnodocumento before any comprobante is loaded, so the
                                    ' feedback carries the fields of the new, unfilled
                                    ' costoComprobante.
                                    Dim noControlPago As String = recepPago.GetNumDocByNoControl(CStr(GenericDataPCPj.Item("NoControl")), serieInfo.BookId)
                                    Try
                                        If noControlPago = "0" Then ' NO EXISTE EL REGISTRO BUSCADO.
                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                LstOfErrorMessageAux = New List(Of String)
                                                LstOfErrorMessageAux.Add((GenericDataPCPj.Item("Usuario").ToString))
                                                LstOfErrorMessageAux.Add(costoComprobante.UUID)
                                                LstOfErrorMessageAux.Add(costoComprobante.FolioSeries)
                                                LstOfErrorMessageAux.Add(costoComprobante.FolioNumber)
                                                LstOfErrorMessageAux.Add("TicketS")
                                                LstOfErrorMessageAux.Add(String.Format("{0}{1}", "Desc. del error", CLS_RecepcionPagosDAO.strnodocumento))
                                                LstOfErrorMessageAux.Add(costoComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                                ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessageAux)
                                            End If
                                            Throw New Exception(CLS_RecepcionPagosDAO.strnodocumento)
                                        Else

                                            SetNewMensaje(GenericBitacora, 1, True, ExisteBitacoraError)
                                            ' The complement found by document number gives the
                                            ' comprobante id and book. GetComprobante uses them to
                                            ' load the full comprobante into costoComprobante.
                                            Dim CompARelaPago3 As CLS_Pago = recepPago.GetComplementoByNumDoc(noControlPago)

                                            If CompARelaPago3 IsNot Nothing AndAlso CompARelaPago3.Id > 0 Then
                                                comp4 = New CLS_ComprobanteBAL
                                                costoComprobante.Id = CompARelaPago3.ComprobanteId
                                                costoComprobante.ComprobanteBookId = CompARelaPago3.ComprobanteBookId
                                                costoComprobante = comp4.GetComprobante(costoComprobante)

                                                If Not IsNothing(costoComprobante) Then
                                                    Dim cancelPagos As Integer = 0
                                                    SetNewMensaje(GenericBitacora, 888, False, NoCanceComprobaCore)

                                                    ' Three cases follow. Already cancelled and
                                                    ' confirmed by isCancelledSAT: only seCanceloError
                                                    ' is set. Already cancelled but not confirmed:
                                                    ' CancelaCFDIRetry runs again. Not cancelled:
                                                    ' CancelaComprobante runs. Only the last two set
                                                    ' cancelPagos, and seCanceloError becomes 1 when the
                                                    ' case counts as cancelled.
                                                    If costoComprobante.IsCancelled Then
                                                        'SE VALIDA SI EL COMPROBANTE YA SE CANCELO EN EL SAT.
                                                        If costoComprobante.Version = "3.2" OrElse costoComprobante.Version = "3.3" OrElse costoComprobante.Version = "4.0" Then
                                                            ' A comprobante that is already cancelled and whose
                                                            ' version is not 3.2, 3.3 or 4.0 is rejected below
                                                            ' with CompYaCancelado.
                                                            If costoComprobante.isCancelledSAT = True Then

                                                                ' SetCanceloDocumento(True) is called through the
                                                                ' class, before both the confirmed case and the
                                                                ' retried case.
                                                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                SetNewMensaje(GenericBitacora, 888, False, NoCanceComprobaSAT)
                                                                seCanceloError = 1
                                                            Else
                                                                SetNewMensaje(GenericBitacora, 888, False, VuelveCancelarSAT)

                                                                'CANCELAR EL COMPROBANTE EN SAT
                                                                CLS_ComprobanteBAL.SetCanceloDocumento(True)
                                                                cancelPagos = comp4.CancelaCFDIRetry(costoComprobante, True)

                                                                If cancelPagos > 0 Then
                                                                    SetNewMensaje(GenericBitacora, 2, True, CanceComproSAT)
                                                                    seCanceloError = 1
                                                                End If
                                                            End If
                                                        Else
                                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                LstOfErrorMessage = New List(Of String)
                                                                LstOfErrorMessage.Add(GenericDataPCPj.Item("Usuario").ToString)
                                                                LstOfErrorMessage.Add(costoComprobante.UUID)
                                                                LstOfErrorMessage.Add(costoComprobante.FolioSeries)
                                                                LstOfErrorMessage.Add(costoComprobante.FolioNumber)
                                                                LstOfErrorMessage.Add("GENERACION")
                                                                LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", CompYaCancelado))
                                                                LstOfErrorMessage.Add(costoComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                                                ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessage)
                                                            End If
                                                            SetNewMensaje(GenericBitacora, 888, False, CompYaCancelado)
                                                            'EL COMPROBANTE YA FUE CANCELADO ANTES POR LO TANTO SE REGRESA EL ERROR
                                                            Throw New Exception(CompYaCancelado)
                                                        End If
                                                    Else

                                                        ' CANCELARLO
                                                        cancelPagos = comp4.CancelaComprobante(costoComprobante, True)
                                                        ' A positive result from CancelaComprobante counts
                                                        ' as cancelled. Zero or less leaves seCanceloError
                                                        ' at 0, but the row still goes on to the policy
                                                        ' step.
                                                        If cancelPagos > 0 Then
                                                            SetNewMensaje(GenericBitacora, 2, True, "Comprobante Cancelado.")
                                                            seCanceloError = 1
                                                        End If
                                                    End If
                                                    ' pagoBAL is rebuilt from the row columns and filled
                                                    ' by GetGenericSQLOperationPago so the client id for
                                                    ' the cancellation policy can be found. FechaPago is
                                                    ' empty when Fecha is null, whereas the generation
                                                    ' path uses the current time.
                                                    pagoBAL.Id = IIf(Not IsDBNull(GenericDataPCPj.Item("IdDraroTro")), GenericDataPCPj.Item("IdDraroTro"), String.Empty)
                                                    pagoBAL.CuentaPago = IIf(Not IsDBNull(GenericDataPCPj.Item("CuentaContable")), GenericDataPCPj.Item("CuentaContable"), String.Empty)
                                                    pagoBAL.RFC = IIf(Not IsDBNull(GenericDataPCPj.Item("RFC")), GenericDataPCPj.Item("RFC"), String.Empty)
                                                    pagoBAL.FechaPago = If(Not IsDBNull(GenericDataPCPj.Item("Fecha")), Convert.ToDateTime(GenericDataPCPj.Item("Fecha")).ToString("yyyy-MM-dd HH:mm"), String.Empty)
                                                    pagoBAL.NoDeControl = IIf(Not IsDBNull(GenericDataPCPj.Item("NoControl")), GenericDataPCPj.Item("NoControl").ToString, String.Empty)

                                                    pagoBAL = InvoiceDAO.GetGenericSQLOperationPago(pagoBAL)

                                                    If pagoBAL.IDCliente = 0 Then
                                                        ClienteCancelacion = ClienteBAL.GetClienteByRfc(pagoBAL.RFC)
                                                        If ClienteCancelacion IsNot Nothing Then
                                                            ClienteIDCancelacion = ClienteCancelacion.Id
                                                        End If
                                                    Else
                                                        ClienteCancelacion = ClienteBAL.GetClienteByRfcClave(pagoBAL.RFC, pagoBAL.IDCliente)
                                                        If ClienteCancelacion IsNot Nothing Then
                                                            ClienteIDCancelacion = ClienteCancelacion.Id
                                                        End If
                                                    End If
                                                    'VALIDACION DE PAGOS CANCELADOS
                                                    Dim QSP As New CLS_InterphasePagosDAL()
                                                    ' GetSeCancelo gates the policy cancellation and the
                                                    ' Guardata step. When it returns False, the row goes
                                                    ' on to the receipt check without touching either.
                                                    Dim seCanceloPagos2 As Boolean = QSP.GetSeCancelo()

                                                    If seCanceloPagos2 = True Then
                                                        ' For a comprobante in series "PP", the operation is
                                                        ' searched under that series instead of the default
                                                        ' payment series.
                                                        If costoComprobante.FolioSeries = "PP" Then
                                                            serieInfo = serieBal.GetSeriesBySerie("PP")
                                                        End If

                                                        SetNewMensaje(GenericBitacora, 888, False, "Busca el pago para cancelar")

                                                        Dim BookGenericOperacion As New CLS_GeneralConfigBAL() With {.ConnectionString = cachedProjectID}

                                                        ' gGeneralConfig was loaded for this company at the
                                                        ' start of the row, so this load runs only if it is
                                                        ' Nothing.
                                                        If gGeneralConfig Is Nothing Then
                                                            gGeneralConfig = BookGenericOperacion.LoadGeneralConfiguracion
                                                        End If

                                                        Dim OperacionBAL As New CLS_OperacionBAL()
                                                        Dim infoOperacionPagoCanc As CLS_OperacionInfo = OperacionBAL.GetOperacionPolizaCXCByUUID(serieInfo, costoComprobante.UUID)

                                                        If Not infoOperacionPagoCanc Is Nothing Then
                                                            Dim cxcFolioPolizaCanc As String
                                                            ' The operation's cancellation folio decides the
                                                            ' case. Empty or "0" means no cancellation policy
                                                            ' exists yet, so one is generated with True and
                                                            ' stored. Any other value fails the row with that
                                                            ' folio in the message.
                                                            If String.IsNullOrEmpty(infoOperacionPagoCanc.cxcFolioPolizaCanc) OrElse infoOperacionPagoCanc.cxcFolioPolizaCanc = "0" Then
                                                                'GENERA POLIZA DE PAGO CANCELADO
                                                                cxcFolioPolizaCanc = recepPago.GenerarPolizaPago(CompARelaPago3, True, ClienteIDCancelacion, Nothing)
                                                                infoOperacionPagoCanc.cxcFolioPolizaCanc = cxcFolioPolizaCanc
                                                                OperacionBAL.UpdateFolioPolizaCXC(infoOperacionPagoCanc, True)
                                                                SetNewMensaje(GenericBitacora, 888, False, "cancelo el comprobante.")
                                                            Else
                                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                    LstOfErrorMessage = New List(Of String)
                                                                    LstOfErrorMessage.Add(GenericDataPCPj.Item("Usuario").ToString)
                                                                    LstOfErrorMessage.Add(costoComprobante.UUID)
                                                                    LstOfErrorMessage.Add(costoComprobante.FolioSeries)
                                                                    LstOfErrorMessage.Add(costoComprobante.FolioNumber)
                                                                    LstOfErrorMessage.Add("TicketS")
                                                                    LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", String.Concat("Poliza de pago cancelado. ", infoOperacionPagoCanc.cxcFolioPolizaCanc)))
                                                                    LstOfErrorMessage.Add(costoComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                                                    ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessage)
                                                                End If
                                                                SetNewMensaje(GenericBitacora, 888, False, String.Concat("Poliza de pago cancelado. ", infoOperacionPagoCanc.cxcFolioPolizaCanc))
                                                                Throw New Exception(String.Concat("Poliza de pago cancelado. ", infoOperacionPagoCanc.cxcFolioPolizaCanc))
                                                            End If
                                                        Else
                                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                LstOfErrorMessage = New List(Of String)
                                                                LstOfErrorMessage.Add(GenericDataPCPj.Item("Usuario").ToString)
                                                                LstOfErrorMessage.Add(costoComprobante.UUID)
                                                                LstOfErrorMessage.Add(costoComprobante.FolioSeries)
                                                                LstOfErrorMessage.Add(costoComprobante.FolioNumber)
                                                                LstOfErrorMessage.Add("TicketS")
                                                                LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", "No existe la Póliza para cancelar el pago con el folio fiscal."))
                                                                LstOfErrorMessage.Add(costoComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                                                ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessage)
                                                            End If
                                                            SetNewMensaje(GenericBitacora, 999, True, "No existe la Póliza para cancelar el pago con el folio fiscal.")
                                                            ' No operation was found for the UUID, so there is
                                                            ' no policy to cancel, and the row fails.
                                                            Throw New Exception("No existe la Póliza para cancelar el pago con el folio fiscal.")
                                                        End If

                                                    End If
                                                    ' Runs only after the policy step, and only when the
                                                    ' company has a Guardata project with automatic
                                                    ' sending enabled.
                                                    If seCanceloPagos2 = True AndAlso Not IsNothing(gGeneralConfig) AndAlso gGeneralConfig.IdGuardataProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                                        Dim dbtgpr As CLS_ProjectInfo
                                                        SetNewMensaje(GenericBitacora, 888, False, "Actualiza nombres de archivos kokolobo.")
                                                        'obteniendo configuraciones del proyecto.
                                                        Dim CflLb As New CLS_LicenseServiceProxy()
                                                        CflLb.LicenseServiceActive()

                                                        ' The project record is read from the system first,
                                                        ' and from the license service only when that
                                                        ' returns Nothing. If both return Nothing, building
                                                        ' the connection string throws outside the inner
                                                        ' Try, and the whole cancellation fails.
                                                        dbtgpr = New CLS_Project().GetProjectFromSys(gGeneralConfig.IdGuardataProject)

                                                        If dbtgpr Is Nothing Then
                                                            dbtgpr = CflLb.GetProject(gGeneralConfig.IdGuardataProject)
                                                        End If
                                                        Dim sqlGuardata As String = SqlHelper.BuildSQLConnectionString(dbtgpr.EbookServer, dbtgpr.EbookUser, dbtgpr.EbookPassword, dbtgpr.EbookDatabase)
                                                        Dim oIoXMLBAL As New CLS_IoXMLBAL.CLS_Interface2GuardataCore

                                                        Dim movId As Integer = 0

                                                        Try
                                                            Dim splashManager As New DevExpress.XtraSplashScreen.SplashScreenManager()
                                                            ' A new SplashScreenManager is passed along with the
                                                            ' UUID, the connection string, "NP" and movId.
                                                            ' Errors here are reported as CANCELADO and logged
                                                            ' but not rethrown, so the row still ends as
                                                            ' cancelled.
                                                            oIoXMLBAL.StartCancelacion(costoComprobante.UUID, sqlGuardata, splashManager, "NP", movId)
                                                        Catch ex As Exception
                                                            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                                LstOfErrorMessage = New List(Of String)
                                                                LstOfErrorMessage.Add(GenericDataPCPj.Item("Usuario").ToString)
                                                                LstOfErrorMessage.Add(costoComprobante.UUID)
                                                                LstOfErrorMessage.Add(costoComprobante.FolioSeries)
                                                                LstOfErrorMessage.Add(costoComprobante.FolioNumber)
                                                                LstOfErrorMessage.Add("CANCELADO")
                                                                LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", ex.Message.Replace("---- Inicio ----", String.Empty).Replace("<|||>", String.Empty).Replace("---- Inicio ----", String.Empty).Replace("---- Fin ----", String.Empty)))
                                                                LstOfErrorMessage.Add(costoComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                                                ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessage)
                                                            End If
                                                            SetNewMensaje(GenericBitacora, 999, True, ex.Message)
                                                        End Try

                                                    End If

                                                    ' The cancellation receipt is mailed only after a
                                                    ' new cancellation in this run, meaning cancelPagos
                                                    ' is above 0, and only when IsAutoSendAcuse is on.
                                                    ' The comprobante is reloaded first, AcuseCancelado
                                                    ' is read from the reloaded copy, and an empty
                                                    ' receipt sends nothing.
                                                    If cancelPagos > 0 AndAlso gGeneralConfig.IsAutoSendAcuse Then
                                                        SetNewMensaje(GenericBitacora, 888, False, String.Empty)
                                                        If costoComprobante IsNot Nothing AndAlso costoComprobante.Id > 0 Then
                                                            costoComprobante = comp4.GetComprobante(costoComprobante)
                                                            Dim acuseCancelado = If(IsDBNull(costoComprobante.AcuseCancelado), String.Empty, costoComprobante.AcuseCancelado)

                                                            If acuseCancelado <> String.Empty Then
                                                                Dim BookGenericOperacion As New CLS_RecepcionPagosBAL
                                                                ' The mail is addressed by noControlPago, the
                                                                ' document number found earlier, with empty address
                                                                ' and text arguments.
                                                                BookGenericOperacion.EnvioCorreoPago(noControlPago, String.Empty, False, False, False, String.Empty, String.Empty)
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                        LstOfErrorMessage = New List(Of String)
                                                        LstOfErrorMessage.Add(GenericDataPCPj.Item("Usuario").ToString)
                                                        LstOfErrorMessage.Add(costoComprobante.UUID)
                                                        LstOfErrorMessage.Add(costoComprobante.FolioSeries)
                                                        LstOfErrorMessage.Add(costoComprobante.FolioNumber)
                                                        LstOfErrorMessage.Add("PASOS")
                                                        LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", CLS_RecepcionPagosDAO.strRegisterNoFoundComprobante))
                                                        LstOfErrorMessage.Add(costoComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                                        ExecuteFeedBackProcess(Nothing, Nothing, LstOfErrorMessage)
                                                    End If
                                                    SetNewMensaje(GenericBitacora, 999, True, CLS_RecepcionPagosDAO.strRegisterNoFoundComprobante)
                                                    Throw New Exception(CLS_RecepcionPagosDAO.strRegisterNoFoundComprobante)
                                                End If
                                                ' The success fields copy the cancelled
                                                ' comprobante's folio, series, XML, UUID and stamp
                                                ' date into operacionGenerica for
                                                ' UpdateFeedBackPagoInfo.
                                                operacionGenerica.IsError = False
                                                operacionGenerica.FacturakProcesado = True
                                                operacionGenerica.IsError = False
                                                operacionGenerica.FacturakErrorMessage = String.Empty
                                                'datos de generacion.
                                                operacionGenerica.FacturakFolio = costoComprobante.FolioNumber
                                                operacionGenerica.FacturakSerie = costoComprobante.FolioSeries
                                                operacionGenerica.FacturakSerieFolio = String.Concat(costoComprobante.FolioSeries, costoComprobante.FolioNumber)
                                                operacionGenerica.FacturakXml = costoComprobante.CFDXML
                                                operacionGenerica.FacturakUUID = costoComprobante.UUID
                                                operacionGenerica.FacturakFhaHoraCFD = costoComprobante.FechaTimbrado

                                                ' Outside DraroTro_To_Facturak mode the cancellation
                                                ' path sends no feedback; only
                                                ' UpdateFeedBackPagoInfo after the Try records the
                                                ' result.
                                                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                                    LstOfErrorMessage = New List(Of String)
                                                    LstOfErrorMessage.Add(GenericDataPCPj.Item("Usuario").ToString)
                                                    LstOfErrorMessage.Add(costoComprobante.UUID)
                                                    LstOfErrorMessage.Add(costoComprobante.FolioSeries)
                                                    LstOfErrorMessage.Add(costoComprobante.FolioNumber)
                                                    LstOfErrorMessage.Add("GENERACION")
                                                    LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", "DOCUMENTO GENERADO CORRECTAMENTE."))
                                                    LstOfErrorMessage.Add(costoComprobante.FechaTimbrado.ToString("yyyy-MM-dd HH:mm"))
                                                    ' Here ExecuteFeedBackProcess gets the operation,
                                                    ' the comprobante and the list at once, as it does
                                                    ' in the error handler just below. Every other call
                                                    ' passes either the objects or a list.
                                                    ExecuteFeedBackProcess(operacionGenerica, costoComprobante, LstOfErrorMessage)
                                                End If
                                                ' seCanceloError is 1 only when a cancellation
                                                ' counted, and the final log entry is written only
                                                ' in that case.
                                                If seCanceloError > 0 Then
                                                    SetNewMensaje(GenericBitacora, 3, True, "Obtenido informacion completa")
                                                End If

                                            Else
                                                ' A complement that is Nothing or has no positive Id
                                                ' is treated as an error and thrown as
                                                ' GetNumDocExcep.
                                                Throw New Exception(CLS_RecepcionPagosDAO.GetNumDocExcep)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' In DraroTro_To_Facturak mode, cancellation failures are
                                        ' reported as PASOS with only the three markers removed,
                                        ' not the sentence list. The stamp date goes through CDate
                                        ' before it is formatted.
                                        If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                            Dim folioSeriePA As String = String.Empty
                                            Dim folioNumberPA As String = String.Empty
                                            Dim uuidPA As String = String.Empty
                                            Dim FechaTimbradoPA As String = String.Empty

                                            If costoComprobante IsNot Nothing Then
                                                If Not String.IsNullOrEmpty(costoComprobante.UUID) Then uuidPA = costoComprobante.UUID
                                                If Not String.IsNullOrEmpty(costoComprobante.FechaTimbrado) Then FechaTimbradoPA = CDate(costoComprobante.FechaTimbrado).ToString("yyyy-MM-dd HH:mm")
                                                If Not String.IsNullOrEmpty(costoComprobante.FolioSeries) Then folioSeriePA = costoComprobante.FolioSeries
                                                If Not String.IsNullOrEmpty(costoComprobante.FolioNumber) Then folioNumberPA = costoComprobante.FolioNumber

                                            End If
                                            LstOfErrorMessage = New List(Of String)
                                            LstOfErrorMessage.Add(GenericDataPCPj.Item("Usuario").ToString)
                                            LstOfErrorMessage.Add(uuidPA)
                                            LstOfErrorMessage.Add(folioSeriePA)
                                            LstOfErrorMessage.Add(folioNumberPA)
                                            LstOfErrorMessage.Add("PASOS")
                                            LstOfErrorMessage.Add(String.Format("{0}{1}", "Desc. del error", ex.Message.ToString.Replace("<|||>", String.Empty).Replace("---- Inicio ----", String.Empty).Replace("---- Fin ----", String.Empty)))
                                            LstOfErrorMessage.Add(FechaTimbradoPA)
                                            ExecuteFeedBackProcess(operacionGenerica, costoComprobante, LstOfErrorMessage)
                                        End If
                                        ' Every cancellation failure is rethrown with a fixed
                                        ' prefix joined without a space, so message X becomes "La
                                        ' cancelacion aplica a FACTURAS con estatus timbrado.X".
                                        ' It then reaches the row handler, which reports it again
                                        ' as CREAR CFD.
                                        Throw New Exception(String.Concat("La cancelacion aplica a FACTURAS con estatus timbrado.", ex.Message))
                                    End Try
                                End If

                            Catch ex As Exception
                                ' Payment row handler. Like the invoice handler, it reports only
                                ' in DraroTro_To_Facturak mode and only once a company has been
                                ' resolved. The UUID, folio and date come from operacionGenerica,
                                ' not from a comprobante.
                                If gSystemConfig IsNot Nothing AndAlso gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                                    Dim serieFolioPA As String = String.Empty
                                    Dim folioNumberPA As String = String.Empty
                                    Dim uuidPA As String = String.Empty
                                    Dim FechaTimbradoPA As String = String.Empty

                                    If operacionGenerica IsNot Nothing Then
                                        If Not String.IsNullOrEmpty(operacionGenerica.UUID) Then uuidPA = operacionGenerica.UUID
                                        If Not String.IsNullOrEmpty(operacionGenerica.FechaTimbrado) Then FechaTimbradoPA = operacionGenerica.FechaTimbrado.ToString("yyyy-MM-dd HH:mm")
                                        If Not String.IsNullOrEmpty(operacionGenerica.FolioSerie) Then serieFolioPA = operacionGenerica.FolioSerie
                                        If Not String.IsNullOrEmpty(operacionGenerica.FolioNumber) Then folioNumberPA = operacionGenerica.FolioNumber

                                    End If

                                    ' Same sentence list as in the invoice paths, here split over
                                    ' several lines, so a message is reduced the same way in every
                                    ' CREAR CFD entry.
                                    Dim Guardar As String = ex.Message.ToString.Replace("<|||>", String.Empty).
                                                         Replace("---- Inicio ----", String.Empty).
                                                         Replace("---- Fin ----", String.Empty).
                                                         Replace("El tipo de relacion no aplica para la sustitucion de folios fiscales anteriores  . El CFDI relacionado no es Valido.", String.Empty).
                                                         Replace("El Receptor del CFDI no se encuentra en la lista de Listados Publicados para tareas de Persona Fisica o Moral. Con actividad cancelada por ACREEDORES DIVERSOS.", String.Empty).
                                                         Replace("El CFDI Origen no cumple con la estructura del encabezado de comprobante o no contiene el nodo y/o elemento Conceptos.", String.Empty).
                                                         Replace("El CFDI no cumple con la descripcion de la clave cfscfd.xslt.", String.Empty).
                                                         Replace("El RFC del Emisor esta repetido en el Archivo dentro del Mismo .text.", String.Empty).
                                                         Replace("El RFC Emisor no cumple con el formato.", String.Empty).
                                                         Replace("El RFC de la operacion no se encuentra en la lista RFC dentro del medio de defensa para no llevar acabo facturas globales.", String.Empty).
                                                         Replace("La version SAT de la cadena original y del certificado no son validas.", String.Empty).
                                                         Replace("El Codigo Postal no es valido para le tarea de Persona Fisica o Moral.", String.Empty).
                                                         Replace("El RFC del Receptor del CFDI no se encuentra dentro de la lista de Listados Publicados para tareas de Persona Fisica o Moral por VENDEDOR NO COMERCIAL.", String.Empty)

                                    ListOfErrores = New List(Of String)
                                    ListOfErrores.Add((GenericDataPCPj.Item("Usuario").ToString))
                                    ListOfErrores.Add(uuidPA)
                                    ListOfErrores.Add(serieFolioPA)
                                    ListOfErrores.Add(folioNumberPA)
                                    ListOfErrores.Add("CREAR CFD")
                                    ListOfErrores.Add(String.Format("{0}{1}", "Desc. del error", Guardar))
                                    ListOfErrores.Add(FechaTimbradoPA)
                                    ExecuteFeedBackProcess(Nothing, Nothing, ListOfErrores)

                                End If
                                ' With SavePrepago set in the interface configuration, a failed
                                ' row still saves a pre-payment, but only when CotROPagos is True,
                                ' seCanceloFact is False and SupPolizaCXCCancelo is empty. And
                                ' evaluates all three tests, and the objects passed are those the
                                ' row had reached, with IdRegistroCancel last.
                                If Not eBookConfigObj Is Nothing Then
                                    If eBookConfigObj.SavePrepago Then
                                        If CotROPagos And Not seCanceloFact And String.IsNullOrEmpty(SupPolizaCXCCancelo) Then
                                            'SE GUARDA EL PRE PAGO PARA QUE PASE AL EBOOK
                                            SavePrePago(operacionGenerica, InvoiceDAO, operacionBALPago, ListOfPagos, RecepPagBAL, infoOperacionPago, GenericBitacora, IdRegistroCancel)
                                        End If
                                    End If
                                End If
                                ' This detail uses the labels ID, Prefijo and No. de Control, and
                                ' takes the series instead of FolioSerie, unlike the invoice
                                ' handler's detail.
                                ErrorDetalle = String.Format("ID:{0}. Prefijo: {1}. No. de Control: {2}", operacionGenerica.Id, operacionGenerica.Serie.Serie, operacionGenerica.NumeroControl)
                                If Not operacionGenerica.IsError Then
                                    ex = New CoreException(ex.Message, ErrorDetalle)
                                End If
                                operacionGenerica.IsError = True
                                ' Payment failures also go to the event log under the Facturak
                                ' source, which the invoice handler does only for the client
                                ' bitacora step.
                                CLS_EventLog.WriteToEventLog(ex.Message, "Facturak", EventLogEntryType.Error, "Error")

                                SetNewMensaje(GenericBitacora, 999, True, ex.Message)
                                operacionGenerica.FacturakProcesado = True

                                operacionGenerica.IsError = True
                                operacionGenerica.FacturakErrorMessage = ex.Message
                                ' FacturakFileNameTXT is overwritten with FileNameTXT, the Usuario
                                ' value last stored when a generation row read its data. The
                                ' payment variant of the CoreException routine then receives the
                                ' operation.
                                operacionGenerica.FacturakFileNameTXT = FileNameTXT
                                CoreException.CoreException_MoverArchivosProcesados_AErrorPago(operacionGenerica)
                                CoreException.CoreException_EnviarCorreoError(ErrorDetalle, ex.Message)
                            End Try

                            ' casos generales.
                            Try
                                ' As in the invoice phase, every payment row that did not Continue
                                ' For is written back. A failed update falls back to
                                ' SimpleUpdatePago with the Id, and the error goes to both the
                                ' event log and the row's log.
                                InvoiceDAO.UpdateFeedBackPagoInfo(operacionGenerica)
                            Catch ex As Exception
                                CLS_EventLog.WriteToEventLog(ex.Message, "Facturak", EventLogEntryType.Error, "Error")
                                InvoiceDAO.SimpleUpdatePago(operacionGenerica.Id)
                                SetNewMensaje(GenericBitacora, 999, True, ex.Message)
                            End Try

                        Next

                    End If
#End Region
                    ' Waits five seconds between passes. The next pass starts again with
                    ' VerifyInterfaseConnection and the import.
                    System.Threading.Thread.Sleep(5000)
                End While
            Catch ex2 As Exception
                ' Any exception that reaches here ends the loop and the method, after a MessageBox
                ' that blocks this thread until it is closed. This includes failures from
                ' VerifyInterfaseConnection, GetInvoicesToProcessMultiEmpresa,
                ' GetInvoicesToProcessPago and any code inside either row handler's Catch.
                System.Windows.Forms.MessageBox.Show(ex2.Message)
            End Try

        End Sub
    End Class
End Namespace
