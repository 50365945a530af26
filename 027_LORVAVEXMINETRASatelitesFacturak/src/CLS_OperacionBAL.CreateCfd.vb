' Turns an operation into a CFD or CFDI, optionally stamps it through a PAC, saves it, and writes
' the resulting folio, UUID and status back into the operation. The method runs a fixed sequence:
' validate the operation and possibly reuse an existing voucher, then load company, certificate,
' serie and folio-control data. Next it builds the CFDLib configuration, converts the operation
' into a version-specific voucher object, seals it, stamps it and maps the result into a
' CLS_ComprobanteInfo. Serie and folio-control reads, the invoice-control insert and the voucher
' save share one SqlCommand transaction, committed only when SaveComprobante is True and rolled
' back on any exception. The global gGeneralConfig is loaded lazily and also changed here, and
' after a save the status update, the XML import, the immediate payment and the folio
' notifications run after the commit.
Imports CFDLib
Imports CFDLib.Utils
Imports LORVAVEX.MINETRA.Constantes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Partial Public Class CLS_OperacionBAL
    ''' <summary>The books of the series, read before a CFDI is made; related CFDIs given by folio are looked up in them.</summary>
    Private m_SeriesBookId As New List(Of Integer)

    ''' <summary>
    ''' Genera el CFD a partir de una OperacionInfo usando CFD3 de LORVAVEX
    ''' Conviene usar esta sobrecarga cuando no se requieren informar y manipular los errores de una entidad en particular.
    ''' </summary>
    ''' <param name="OperacionInfo">Infromacion de la operacion.</param>
    ''' <param name="AddendaInfo">Informacion de la addenda a colocar en el CFD.</param>
    ''' <param name="SaveComprobante">Indica si el comprobante sera guardado en la BD.</param>
    ''' <param name="VerifyExistingComprobante">Indica si se requiere verificar si ya existe un comprobante para la operacion indicada e intentar reutilizarla para generar el CFD XML y QR.</param>
    ''' <param name="UserInvoiceControl">Indica si se usa externamente la factura para llamar a esta funcion</param>
    ''' <param name="RegresarComprobanteExistente">Indica si nunca regenera el comprobante si ya existe</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' La información sobre las errores (por entidad) se pueden manipular a partir de AggregateException en la capa que use a esta interface
    ''' CreateCfdWithLorvavexLibrary # (Numero)
    ''' 1. ?? - Obtener el Comprobante ya generado del cual va a tomar la informacion la nueva cancelada.
    ''' 2. ?? - Crear Comprobante CFD a partir de la operacionInfo (ver si se puede poner a nivel de la librería)
    ''' 3. ?? - Crear Entidad CFDLib.CFDEntity
    ''' 4. ?? - Llamar al método para generar el CFD (ver si se puede poner a nivel de la librería)
    ''' 5. ?? - guardar Comprobante CFD
    ''' </remarks>
    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo,
                                             ByVal AddendaInfo As CLS_AddendaInfo,
                                             ByVal SaveComprobante As Boolean,
                                             ByVal VerifyExistingComprobante As Boolean,
                                             ByVal UserInvoiceControl As Boolean,
                                             ByVal RegresarComprobanteExistente As Boolean) As CLS_ComprobanteInfo

        ' Filled in one of three ways: the reused existing voucher, the freshly built voucher from
        ' the CFDLib result, or left Nothing when no voucher is produced.
        Dim ObjectComprobante As CLS_ComprobanteInfo
        Dim EstuderConfig As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo
        Dim ComprobanteBAL As CLS_ComprobanteBAL
        Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

        Dim objCertificadoBAL As CLS_CertificadoBAL
        Dim CertificadoInfo As CLS_CertificadoInfo 'leido de Certificado
        Dim SerieInfo As CLS_SerieInfo  'leido de Serie
        'Leido de CFDs para definir Folio
        Dim FoliosControlInfo As CLS_FoliosControlInfo  'leido de FoliosControl
        ' Starts as Nothing so both catch blocks and the Finally can tell whether a transaction
        ' was ever opened before the failure.
        Dim cmd As CLS_SqlCommandWithTransaction = Nothing

        Dim ConfiguracionPacInfo As CLS_ConfiguracionPacInfo 'leido de Configuracion
        Dim ConfiguracionCFDILorvavex As CFDLib.Entities.ConfiguracionEntity 'Configuracion de la libreria
        Dim CertificadoCFDIEntity As CFDLib.Entities.CertificadoEntity
        Dim FoliosEntity As CFDLib.Entities.FoliosEntity

        ' Declared as Object because it holds either the CFD 3.3 voucher type or the older
        ' ComprobanteEntity. Every later member access on it (Emisor, Fecha, Receptor, Impuestos,
        ' SubTotal, Total) is late-bound, so both types must expose those members with the same
        ' names.
        Dim ComprobanteCFDIEntity As Object
        Dim CFDIEntity As CFDLib.Entities.CfdEntity
        Dim Folio As Long

        ' Collects addenda failures from both addenda attempts instead of aborting generation; a
        ' later failure overwrites an earlier one.
        Dim ExceptionMsg As String = String.Empty

        Try
            ' Runs the validity check on a separate CLS_OperacionBAL sharing this connection
            ' string, so an invalid operation fails before any configuration or database work
            ' starts.
            If Not New CLS_OperacionBAL With {.ConnectionString = ConnectionString}.EsPrefacturaValida(OperacionInfo) Then
                Throw New Exception("Error: La prefactura NO es válida")
            End If

            ComprobanteBAL = New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
            ObjectComprobante = Nothing
            If VerifyExistingComprobante Then
                ' Looks up a previous Factura voucher for this operation by series and operation
                ' Id, only when the caller asked for reuse.
                ObjectComprobante = ComprobanteBAL.GetComprobante(OperacionInfo.FolioSerie, OperacionInfo.Id, CLS_ComprobanteInfo.eComprobanteType.Factura)
            End If
            If VerifyExistingComprobante AndAlso ObjectComprobante IsNot Nothing Then
                ' A live existing voucher is returned as is, without generating anything: the
                ' operation takes its series, folio and date, and its NumeroControl gets the
                ' "REEMPLAZADO:" prefix only in the returned object, since no save happens on this
                ' path.
                If Not ObjectComprobante.IsCancelled Then
                    ObjectComprobante.NumeroControl = String.Format("REEMPLAZADO: {0}", ObjectComprobante.NumeroControl)
                    If VerifyExistingComprobante AndAlso ObjectComprobante IsNot Nothing Then
                        OperacionInfo.FolioSerie = ObjectComprobante.FolioSeries
                        OperacionInfo.FolioNumber = ObjectComprobante.FolioNumber
                        OperacionInfo.InvoiceDate = ObjectComprobante.InvoiceDate
                        Return ObjectComprobante
                    End If
                End If
                ' Reached only when the existing voucher is cancelled. The flag is copied to the
                ' operation and generation continues, and a cancelled operation later skips the
                ' invoice-control insert.
                OperacionInfo.IsCancelled = ObjectComprobante.IsCancelled
            End If

            ' Proxy settings and the user configuration passed to the expiration and folio
            ' notifications come from this client configuration.
            EstuderConfig = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()
            ' The general configuration is a global loaded once per process. Later steps change
            ' its decimal count and possibly its PAC, so those changes carry into later calls.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = New CLS_GeneralConfigBAL With {.ConnectionString = Me.ConnectionString}.LoadGeneralConfiguracion()
            End If


            CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}.GetCompaniaInfo()
            If CompaniaInfo Is Nothing Then
                Throw (New Exception("La Información de la Compañia no está dada de alta"))
            End If

            'Obtenemos la información del Certificado para el CFD
            objCertificadoBAL = New CLS_CertificadoBAL With {.ConnectionString = ConnectionString, .TempPath = TempPath}
            ' The active certificate is chosen by the operation's invoice date, so a back-dated
            ' operation may need a certificate that is no longer current.
            CertificadoInfo = objCertificadoBAL.GetCertificadoActivo(OperacionInfo.InvoiceDate)

            If CertificadoInfo Is Nothing Then
                Throw New Exception("No existe un Certificado activo.")
            End If

            'Obtenemos el archivo del Certificado de la carpeta temp local
            CertificadoInfo.ResultKeyFile = objCertificadoBAL.RestoreCertificadoFileFromDb(CertificadoInfo)

            'verificar fecha de expiracion
            objCertificadoBAL.NotifyCertificateExpiration(CertificadoInfo, EstuderConfig)
            ' Reloaded on every call, so the list always reflects the current books rather than
            ' those of a previous invocation.
            m_SeriesBookId = m_OperacionDAO.GetSeriesBookId()

            ' Opens the transaction that the serie read, folio control read, invoice-control
            ' insert, voucher save and SetAsProcessed all share.
            cmd = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            Dim serieBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}

            ' Reads the serie for the operation's series and folio inside the transaction. A
            ' missing serie aborts with a message naming the requested series.
            SerieInfo = serieBAL.GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, cmd, False)

            If SerieInfo Is Nothing Then
                Throw New Exception(String.Format("Error: No hay serie disponible para facturar la serie {0}", OperacionInfo.FolioSerie))
            End If

            'Siguiente Folio
            Dim FoliosControlBAL As New CLS_FoliosControlBAL With {.ConnectionString = Me.ConnectionString}
            ' Starts as an empty object so it is never Nothing for non-3.3 versions; only the 3.3
            ' branch replaces it with the stored row.
            FoliosControlInfo = New CLS_FoliosControlInfo()

            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33 Then
                ' version CFD 3.3
                FoliosControlInfo = FoliosControlBAL.GetFoliosControl(cmd)

                'verificar si se puede seguir facturando con este responsable
                If FoliosControlInfo Is Nothing OrElse
                    FoliosControlInfo.FolioConsumidos > FoliosControlInfo.FoliosComprados Then
                    ' The check throws only when consumed stamps exceed purchased ones. With 100
                    ' bought and 100 consumed generation still proceeds; with 101 consumed it
                    ' stops.
                    Throw New Exception(String.Format("No quedan timbres para facturar en el CSD con Serie {0}", OperacionInfo.FolioSerie))
                End If
            End If


            ' A folio already assigned to the operation is kept, for example when regenerating a
            ' cancelled voucher; otherwise the serie's next folio is used. FolioNumber 0 with
            ' NextFolio 57 gives folio 57.
            If OperacionInfo.FolioNumber > 0 Then
                Folio = CLng(OperacionInfo.FolioNumber)
            Else
                Folio = SerieInfo.NextFolio
            End If

            Dim invoiceControlBAL As New Interfaces.CLS_InvoiceControlBAL With {.ConnectionString = Me.ConnectionString}
            ' Registers the folio in invoice control inside the transaction so it is rolled back
            ' with the voucher. Cancelled operations skip this insert because their folio was
            ' already registered.
            If UserInvoiceControl And Not OperacionInfo.IsCancelled Then
                invoiceControlBAL.Insert(SerieInfo.Serie, Folio, SerieInfo.Rfc, cmd)
            End If

            'Obtenemos los decimales que se le quitarán a la cantidad en el CFD
            Dim monedaBAL As New CLS_CFDIMonedaBAL
            Dim decimales As Integer = 2
            ' The currency's decimal count drives both the CFDLib configuration and the global
            ' NoDecimalesCFD, which later callers of gGeneralConfig will see.
            decimales = monedaBAL.Decimales(OperacionInfo.Moneda)

            gGeneralConfig.NoDecimalesCFD = decimales

            ' Sealing starts enabled and is switched off only for series whose TimbraFactura is
            ' "NO".
            ConfiguracionCFDILorvavex = New CFDLib.Entities.ConfiguracionEntity() With {
                    .CantidadDecimalesEnCFD = decimales,
                    .HideExchangeRate = gGeneralConfig.HideExchangeRateXML,
                    .SellarComprobante = True,
                    .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.IdIntegrador), Decodifica_(gGeneralConfig.IdIntegrador)),
                    .SendToMinetra = gGeneralConfig.SendCFDIToMinetra
                }
            With ConfiguracionCFDILorvavex
                ' In production the credentials come from the stored configuration through
                ' Decodifica_. Otherwise they come from fixed literals passed through
                ' AES256_Decrypt, so test runs never use the production account.
                .Konesh_token = If(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_token), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("Konesh"))
                .Konesh_cuenta = If(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_cuenta), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("Cuenta1"))
                .Konesh_usuario = If(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_usuario), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("Usuario1"))
                .Konesh_password = If(gGeneralConfig.CFDIEnProduccion, Decodifica_(gGeneralConfig.Konesh_password), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("Password"))
                .IsProxy = EstuderConfig.IsProxy
                .ProxyServer = EstuderConfig.ProxyServer
                .ProxyPort = EstuderConfig.ProxyPort
                .ProxyUser = EstuderConfig.ProxyLogin
                .ProxyPassword = EstuderConfig.ProxyPass

            End With

            ' Exact, case-sensitive match: only the literal "PESOS" forces zero decimals,
            ' overriding the value read from the currency catalogue.
            If OperacionInfo.Moneda = "PESOS" Then
                ConfiguracionCFDILorvavex.CantidadDecimalesEnCFD = 0
            End If

            'Verificamos si debe obtener los datos de usuario y clave del Pac
            If (gGeneralConfig.CFDIEnProduccion AndAlso gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_FormasDigitales) _
            Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_AgentePAC Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_ServiciosAdmonCFD Then

                ' PAC user and password are loaded in three cases: CFDI_FormasDigitales in
                ' production, and CFDI_AgentePAC or CFDI_ServiciosAdmonCFD in any mode. Missing
                ' PAC configuration in those cases aborts generation.
                Dim ConfiguracionPacBAL As New CLS_ConfiguracionPacBAL
                ConfiguracionPacInfo = ConfiguracionPacBAL.GetConfiguracionPAC()
                If Not (ConfiguracionPacInfo Is Nothing) Then
                    ConfiguracionCFDILorvavex.UsuarioPAC = ConfiguracionPacInfo.Usuario
                    ConfiguracionCFDILorvavex.PasswordPAC = ConfiguracionPacInfo.Password
                Else
                    Throw New Exception("No existe ninguna configuración del PAC con el que se va a Timbrar")
                End If
            End If

            ' Copies the certificate fields into the library entity. The key itself travels
            ' separately as the temp file path.
            CertificadoCFDIEntity = New CFDLib.Entities.CertificadoEntity()

            'Leemos la información del certificado seleccionado
            CertificadoCFDIEntity.Active = CertificadoInfo.Active
            CertificadoCFDIEntity.Data = CertificadoInfo.Data
            CertificadoCFDIEntity.SerialNumber = CertificadoInfo.SerialNumber
            CertificadoCFDIEntity.ValidFrom = CertificadoInfo.ValidFrom
            CertificadoCFDIEntity.ValidTo = CertificadoInfo.ValidTo
            CertificadoCFDIEntity.PrivateKeyLength = CertificadoInfo.PrivateKeyLength

            ' NextFolio carries the folio chosen above, not necessarily the serie's own next
            ' value.
            FoliosEntity = New CFDLib.Entities.FoliosEntity()
            With FoliosEntity
                .ApprovalNumber = SerieInfo.ApprovalNumber
                .ApprovalYear = SerieInfo.ApprovalYear
                .FirstFolio = SerieInfo.FirstFolio
                .LastFolio = SerieInfo.LastFolio
                .NextFolio = Folio
                .Rfc = SerieInfo.Rfc
                .SerialKey = SerieInfo.SerialKey
                .Serie = SerieInfo.Serie
                ' Folio ranges are enforced only for versions before 3.3, where the limit is the
                ' serie's LastFolio. With LastFolio 500, folio 501 throws. Version 3.3 is limited
                ' by stamp counts instead.
                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFD_33 AndAlso .NextFolio > .LastFolio Then
                    Throw New Exception(String.Format("No quedan folios para facturar en la Serie {0}", SerieInfo.Serie))
                End If
            End With

            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33 Then
                ' The converter matches the configured version, and its result type must match the
                ' cast used in the generator branch below.
                ComprobanteCFDIEntity = Convert2Comprobante33(OperacionInfo, CompaniaInfo, AddendaInfo)
            Else
                ComprobanteCFDIEntity = Convert2Comprobante(OperacionInfo, CompaniaInfo, AddendaInfo)
            End If
            ' Runs before sealing, using the emitter RFC read late-bound from the converted
            ' voucher.
            SaveOperacionOriginal(ComprobanteCFDIEntity.Emisor.RFC, SerieInfo.Serie, FoliosEntity, OperacionInfo)

            If SerieInfo.TimbraFactura = "NO" Then
                ConfiguracionCFDILorvavex.SellarComprobante = False
            End If

            Try
                'Libreria  Lorvavex
                Dim strLlaveKey As String = CertificadoInfo.ResultKeyFile
                Dim strDirectorioTrabajoCFDs As String = String.Format("{0}", TempPath)
                CFDIEntity = Nothing

                Select Case gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFD_2, CLS_GeneralConfigInfo.eCFDVersion.CFD_3

                        ' Versions 2 and 3 both go through the CFD3 generator, and version 3.3
                        ' through CFD33, which also receives the production flag. Any other
                        ' version uses the base CFD generator.
                        CFDIEntity = New CFD3().GeneraFacturaEx(CertificadoCFDIEntity, FoliosEntity, DirectCast(ComprobanteCFDIEntity, CFDLib.Entities.ComprobanteEntity), strLlaveKey, strDirectorioTrabajoCFDs, ConfiguracionCFDILorvavex)
                    Case CLS_GeneralConfigInfo.eCFDVersion.CFD_33

                        CFDIEntity = New CFD33().GeneraFacturaEx(CertificadoCFDIEntity, FoliosEntity, DirectCast(ComprobanteCFDIEntity, CFDLib.Entities.Cfd33.Comprobante), strLlaveKey, strDirectorioTrabajoCFDs, ConfiguracionCFDILorvavex, gGeneralConfig.CFDIEnProduccion)

                    Case Else
                        CFDIEntity = New CFD().GeneraFacturaEx(CertificadoCFDIEntity, FoliosEntity, DirectCast(ComprobanteCFDIEntity, CFDLib.Entities.ComprobanteEntity), strLlaveKey, strDirectorioTrabajoCFDs, ConfiguracionCFDILorvavex)
                End Select

                ' The library result takes the date from the converted voucher, so the saved
                ' InvoiceDate and the CFD date agree.
                CFDIEntity.Fecha = ComprobanteCFDIEntity.Fecha
                ComprobanteCFDIEntity.IsCancelled = OperacionInfo.IsCancelled

                Try

                    If Not (AddendaInfo Is Nothing) Then
                        ' Addenda marked as a complement (AddendaComplemento = 1) are added before
                        ' stamping, so they are part of the stamped XML. TipoComprobante 0 means
                        ' the addenda applies to every operation type.
                        If AddendaInfo.AddendaComplemento = 1 AndAlso (AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.TipoOperacion) Then
                            GetAddendaToCfd(CFDIEntity, OperacionInfo, AddendaInfo)
                        End If
                    End If
                Catch ex As Exception
                    ExceptionMsg = ex.Message
                End Try

                Dim privateServer As String

                Dim xmlComprobanteValue As String

                ' Stamping is skipped entirely for series with TimbraFactura "NO", and the voucher
                ' produced by the generator is used as is.
                If SerieInfo.TimbraFactura <> "NO" Then

                    ' The emitter RFC can override the configured PAC. A non-empty answer that
                    ' matches a known code sets PSECFDI. The global configuration is saved in
                    ' every non-empty case, so the override persists for later calls and other
                    ' users.
                    privateServer = New CLS_FacturakServiceProxy().GetPACByRFC(ComprobanteCFDIEntity.Emisor.RFC)
                    If privateServer <> String.Empty Then
                        Select Case privateServer
                            Case "FOLPRIV"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_FolPrivados
                            Case "PROFEMSA"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Profesional_MisCuentas
                            Case "GRUPO_DECICO"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Grupo_DECICO
                            Case "ECODEX"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_AgentePAC
                            Case "SWMX"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_ServiciosAdmonCFD
                            Case "EDICOMEX"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Edicom
                            Case "BTFMX"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_BuzonTributFiscal
                            Case "GCV"
                                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Gecovisa
                        End Select
                        Dim confg As New CLS_GeneralConfigBAL
                        confg.Save(gGeneralConfig)
                    End If

                    ' Keeps the XML as it was before stamping. The declaration replacement below
                    ' builds the final XML from this copy.
                    xmlComprobanteValue = CFDIEntity.CFDXML

                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_2 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_3 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33 Then

                        ' IIf evaluates both arguments, so both library objects are created and
                        ' one is discarded. CFD2 is Object, so the Create calls below are resolved
                        ' by late binding.
                        Dim CFD2 As Object = IIf(gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33, New CFD33, New CFD3)

                        ' Only the listed PAC values replace CFDIEntity with a stamped result. Any
                        ' other PSECFDI value leaves the unstamped generator output in place.
                        Select Case gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_FolPrivados

                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreatePrivateCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Profesional_MisCuentas
                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreateProfesionalCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Grupo_DECICO
                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreateDecicoCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With

                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_AgentePAC
                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreateAgentePACCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With

                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_ServiciosAdmonCFD
                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreateServivicosAdmonCFDCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With

                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Edicom
                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreateEdicomCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_BuzonTributFiscal
                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreateBuzonTributFiscalCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With

                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Gecovisa
                                With gGeneralConfig
                                    CFDIEntity = CFD2.CreateGecovisaCFDI(ComprobanteCFDIEntity, CFDIEntity, ConfiguracionCFDILorvavex, .UserName, .Password, .CFDIEnProduccion, config.LicenseCode, config.ProjectCode)
                                End With
                        End Select
                    End If

                    If CFDIEntity.CFDXML.StartsWith("<?xml version=""1.0"" encoding=""UTF-8""?>") Then
                        CFDIEntity.CFDXML = xmlComprobanteValue.Replace("<?xml version=""1.0"" encoding=""UTF-8""?>", String.Format("<?xml version=""1.0"" encoding=""UTF-8""?><!--CFD-I VÁLIDO POR EL SERVICIO DE ADMINISTRACIÓN TRIBUTARIA= {0}-->", CFDIEntity.CFDXML))
                    End If
                End If

                Try
                    If AddendaInfo IsNot Nothing Then
                        If AddendaInfo.AddendaComplemento <> 1 AndAlso (AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.TipoOperacion) Then
                            ' Non-complement addenda are added after stamping, so they sit outside
                            ' the stamped content.
                            GetAddendaToCfd(CFDIEntity, OperacionInfo, AddendaInfo)
                        End If
                    End If
                Catch ex As Exception
                    ExceptionMsg = ex.Message
                End Try

                ' A Nothing result from the generator or the PAC call ends in the "No se obtuvo el
                ' comprobante (PAC)" exception below.
                If CFDIEntity IsNot Nothing Then

                    ObjectComprobante = New CLS_ComprobanteInfo()

                    ObjectComprobante.CertificateSerialNumber = CFDIEntity.NoCertificado
                    ObjectComprobante.CFDXML = CFDIEntity.CFDXML.Trim
                    ObjectComprobante.DigitalSeal = CFDIEntity.Sello
                    ObjectComprobante.FolioApprovalNumber = CFDIEntity.ApprovalNumber
                    ObjectComprobante.FolioApprovalYear = CFDIEntity.ApprovalYear
                    ObjectComprobante.FolioSeries = CFDIEntity.Serie
                    ObjectComprobante.FolioNumber = CFDIEntity.Folio
                    ObjectComprobante.OriginalString = CFDIEntity.CadenaOriginal
                    ObjectComprobante.Version = CFDIEntity.Version
                    ' A zero or negative exchange rate is treated as 1, so the amounts below stay
                    ' in the voucher currency. With Paridad 17.5 a SubTotal of 100 is stored as
                    ' 1750.
                    If OperacionInfo.Paridad <= 0 Then OperacionInfo.Paridad = 1

                    ObjectComprobante.InvoiceDate = ComprobanteCFDIEntity.Fecha
                    ObjectComprobante.ReceptorRfc = ComprobanteCFDIEntity.Receptor.RFC
                    ObjectComprobante.ReceptorName = ComprobanteCFDIEntity.Receptor.Nombre
                    ObjectComprobante.EmisorRFC = ComprobanteCFDIEntity.Emisor.RFC
                    ObjectComprobante.EmisorName = ComprobanteCFDIEntity.Emisor.Nombre
                    ObjectComprobante.Email = OperacionInfo.Receptor.Email
                    ' Discount, tax and totals are stored in local currency by multiplying by
                    ' Paridad, while the retention fields are copied unconverted from the
                    ' operation.
                    ObjectComprobante.Descuento = ComprobanteCFDIEntity.Descuento * OperacionInfo.Paridad
                    ObjectComprobante.Iva = ComprobanteCFDIEntity.Impuestos.TotalImpuestosTrasladados * OperacionInfo.Paridad
                    ObjectComprobante.IvaRetenido = OperacionInfo.IvaRetenido
                    ObjectComprobante.IsrRetenido = OperacionInfo.IsrRetenido
                    ObjectComprobante.SubTotal = ComprobanteCFDIEntity.SubTotal * OperacionInfo.Paridad
                    ObjectComprobante.Descuento = OperacionInfo.DescuentoImporte
                    ObjectComprobante.Total = ComprobanteCFDIEntity.Total * OperacionInfo.Paridad
                    ObjectComprobante.IsCancelled = False
                    ObjectComprobante.IsSent = False
                    ObjectComprobante.OperationType = OperacionInfo.TipoComprobante.Id
                    ObjectComprobante.OperationBookId = SerieInfo.BookId
                    ObjectComprobante.OperationId = OperacionInfo.Id
                    ObjectComprobante.SerieId = SerieInfo.Id
                    ObjectComprobante.Impresiones = CInt(OperacionInfo.Impresiones)
                    ObjectComprobante.IsEspecial = OperacionInfo.IsEspecial
                    ' Case-insensitive comparison, so "contado" or "Contado" also marks the
                    ' voucher as paid. Any other condition leaves it unpaid.
                    ObjectComprobante.IsPaid = (String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0)

                    ObjectComprobante.NumeroControl = OperacionInfo.NumeroControl
                    ObjectComprobante.NumeroOrden = OperacionInfo.NumeroOrden
                    ObjectComprobante.NumeroRemision = CStr(OperacionInfo.NumeroRemision)
                    ObjectComprobante.Departamento = OperacionInfo.Departamento
                    ObjectComprobante.Moneda = OperacionInfo.Moneda
                    ObjectComprobante.Paridad = OperacionInfo.Paridad
                    ObjectComprobante.LugarExpedicion = ComprobanteCFDIEntity.LugarExpedicion

                    ' Returns the object used from here on, so its result replaces the voucher
                    ' built above.
                    ObjectComprobante = InfoAduanaInBookCFDs(ObjectComprobante, OperacionInfo)


                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_2 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_3 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33 Then
                        'Obtenemos todos los datos del SAT
                        If CFDIEntity.TimbreFiscalDigital IsNot Nothing Then
                            ObjectComprobante.UUID = CFDIEntity.TimbreFiscalDigital.UUID
                            ObjectComprobante.FechaTimbrado = CFDIEntity.TimbreFiscalDigital.FechaTimbrado
                            ObjectComprobante.CertificadoSAT = CFDIEntity.TimbreFiscalDigital.noCertificadoSAT
                            ObjectComprobante.DigitalSealSAT = CFDIEntity.TimbreFiscalDigital.selloSAT
                            ' Built from the local-currency Total computed above, not from the
                            ' voucher's own currency amount.
                            ObjectComprobante.TotalEnLetras = CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(ObjectComprobante.Total)
                            ObjectComprobante.TimbreDigital = CFDIEntity.TimbreFiscalDigital.selloSAT
                            ' Builds the stamp's original string as version "1.0", UUID, stamp
                            ' date in yyyy-MM-ddTHH:mm:ss, CFD seal and SAT certificate number,
                            ' joined by "|".
                            ObjectComprobante.OriginalStringSAT = String.Format("{0}|{1}|{2}|{3}|{4}", _
                                                                                "1.0", _
                                                                                CFDIEntity.TimbreFiscalDigital.UUID, _
                                                                                CFDIEntity.TimbreFiscalDigital.FechaTimbrado.ToString("yyyy-MM-ddTHH:mm:ss"), _
                                                                                CFDIEntity.TimbreFiscalDigital.selloCFD, _
                                                                                CFDIEntity.TimbreFiscalDigital.noCertificadoSAT)

                        End If

                    End If

                    ObjectComprobante.ClaveCliente = OperacionInfo.Receptor.ClaveCliente
                    ' A zero or negative client id leaves the voucher's IDCliente at its default.
                    If OperacionInfo.IDCliente > 0 Then
                        ObjectComprobante.IDCliente = OperacionInfo.IDCliente
                    End If

                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_2 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_3 Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33 Then

                        ' Records which PAC stamped the voucher. It reads PSECFDI after a possible
                        ' RFC override above, and values outside this list are not copied.
                        Select Case gGeneralConfig.PSECFDI
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_FolPrivados
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_FolPrivados
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Profesional_MisCuentas
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Profesional_MisCuentas
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Grupo_DECICO
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Grupo_DECICO
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_AgentePAC
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_AgentePAC
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_ServiciosAdmonCFD
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_ServiciosAdmonCFD
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Edicom
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Edicom
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_BuzonTributFiscal
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_BuzonTributFiscal
                            Case CLS_GeneralConfigInfo.ePSECFDI.CFDI_Gecovisa
                                ObjectComprobante.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.CFDI_Gecovisa


                        End Select
                    End If

                    ' Any non-empty relation type marks the voucher as having related CFDIs.
                    If Not (String.IsNullOrEmpty(OperacionInfo.TipoRelacionCFDIRelacionado)) Then
                        ObjectComprobante.EstatusRelacion = True
                    End If

                    If SaveComprobante Then
                        ' A serie with an empty name forces an empty FolioSeries, whatever series
                        ' the library result carried.
                        If SerieInfo.Serie = String.Empty Then
                            ObjectComprobante.FolioSeries = String.Empty
                        End If
                        ComprobanteBAL = New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
                        ' The save runs inside the shared transaction. The Id and
                        ' ComprobanteBookId read from ObjectComprobante afterwards are whatever
                        ' this save leaves on the object.
                        ComprobanteBAL.Save(ObjectComprobante, cmd, Date.MinValue)

                        If UserInvoiceControl Then
                            invoiceControlBAL.SetAsProcessed(SerieInfo.Serie, Folio, SerieInfo.Rfc, cmd)
                        End If
                        ' Commit happens here, before the status update, the XML import and the
                        ' payment. Those later steps are not part of this transaction.
                        cmd.CommitTransaction()
                        cmd.Dispose()

                        OperacionInfo.FolioSerie = ObjectComprobante.FolioSeries
                        OperacionInfo.FolioNumber = ObjectComprobante.FolioNumber
                        OperacionInfo.InvoiceDate = ObjectComprobante.InvoiceDate
                        ' These values are read after the save, so the operation points at the
                        ' stored voucher row.
                        OperacionInfo.CfdBookId = ObjectComprobante.ComprobanteBookId
                        OperacionInfo.CfdId = ObjectComprobante.Id
                        OperacionInfo.UUID = ObjectComprobante.UUID
                        OperacionInfo.FechaTimbrado = ObjectComprobante.FechaTimbrado
                        OperacionInfo.IsPaid = ObjectComprobante.IsPaid
                        OperacionInfo.IsCancelled = ObjectComprobante.IsCancelled
                        OperacionInfo.CancelledOn = CStr(ObjectComprobante.CancelledOn)
                        OperacionInfo.IsGenerated = True
                        OperacionInfo.BookId = SerieInfo.BookId
                        OperacionInfo.Version = ObjectComprobante.Version

                        ' Replaces the shared DAO with a fresh instance on this connection string
                        ' before marking the operation as generated.
                        m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = Me.ConnectionString}
                        m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, String.Empty)

                        'update guardata
                        Try
                            ' The global connection string is resolved at most once per process,
                            ' and only when automatic sending is enabled. It tries a project
                            ' lookup by name, then the system project list, then the license
                            ' service.
                            If String.IsNullOrEmpty(gGuardataConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then

                                gGuardataConnectionString = Me.FindProjectSinfGuardata("Guardata")

                                If String.IsNullOrWhiteSpace(gGuardataConnectionString) Then
                                    Dim licenseService As New CLS_LicenseServiceProxy
                                    licenseService.LicenseServiceActive()
                                    Dim project As CLS_ProjectInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(gGeneralConfig.IdGuardataProject)
                                    If project Is Nothing Then
                                        project = licenseService.GetProject(gGeneralConfig.IdGuardataProject)
                                    End If

                                    gGuardataConnectionString = SqlHelper.BuildSQLConnectionString(project.EbookServer,
                                                                                                    project.EbookUser,
                                                                                                    project.EbookPassword,
                                                                                                    project.EbookDatabase)
                                End If

                            End If

                            If Not String.IsNullOrEmpty(gGuardataConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                Dim CLS_Interface2GuardataCore As New CLS_IoXMLBAL.CLS_Interface2GuardataCore

                                ' Failures anywhere in this block are written to the log under the
                                ' current user and never fail the invoice that was already
                                ' committed.
                                CLS_Interface2GuardataCore.StartImportation(ObjectComprobante.UUID, gGuardataConnectionString, "24")
                            End If
                        Catch ex As Exception
                            Dim bitacora As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                            bitacora.PushBitacora(PROCNASA.[GLOBAL].gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Errores, ex.Message)
                        End Try

                        'Si es ingreso genera el pago inmediato
                        If OperacionInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso OperacionInfo.GenPago Then
                            Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
                            Dim NewPago As CLS_Pago = RecepcionPagosBAL.InsPagoInmediato(OperacionInfo)
                            Dim PagosColl As New List(Of CLS_Pago) From {NewPago}
                            Dim OperacionPagoInfo As CLS_OperacionInfo
                            OperacionPagoInfo = RecepcionPagosBAL.CreateOperacionPago(OperacionInfo.ExpedidoEn.CodigoPostal,
                                                                            OperacionInfo.Receptor.Rfc,
                                                                            OperacionInfo.Receptor.RazonSocial,
                                                                            OperacionInfo.ResidenciaFiscal,
                                                                            OperacionInfo.NumRegIdTrib,
                                                                            String.Empty,
                                                                            String.Empty,
                                                                            Nothing, String.Empty)

                            If OperacionInfo.IDCliente > 0 Then
                                OperacionPagoInfo.IDCliente = OperacionInfo.IDCliente
                            End If

                            'Crea CDFI tipo P
                            Dim ComprobantePago As CLS_ComprobanteInfo = RecepcionPagosBAL.CreateCfdSinTimbrar(OperacionPagoInfo,
                                                                          RecepcionPagosBAL.ConvertPagotoCFDPago(PagosColl),
                                                                          TempPath)
                            'Generar Poliza CXC y actualiza PolizaId de la operacion del pago en Cxc
                            Dim IdCliente As Integer = OperacionInfo.IDCliente
                            ' A value of 0 uses the default poliza, 2 uses the DorlaTix poliza,
                            ' and 1 generates none.
                            If (gGeneralConfig.idCxCProcesoDeContabilizacion = 0) Then

                                OperacionPagoInfo.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPago(NewPago, False, IdCliente, Nothing)
                            Else
                                Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                    Case 1
                                    Case 2
                                        OperacionPagoInfo.cxcFolioPoliza = RecepcionPagosBAL.GenerarPolizaPago_DorlaTix(NewPago, False, IdCliente)
                                End Select
                            End If
                            ' The payment is saved after the poliza step, and the returned Id is
                            ' stored back into the collection's only element.
                            PagosColl(0).Id = RecepcionPagosBAL.Save(PagosColl)

                            m_OperacionDAO.UpdateFolioPolizaCXC(OperacionPagoInfo, OperacionPagoInfo.IsCancelled)
                            ' Payment and payment voucher are linked only when a payment voucher
                            ' was actually produced.
                            If ComprobantePago IsNot Nothing Then RecepcionPagosBAL.UpdatePagoGen(PagosColl(0).Id, ComprobantePago.Id, ComprobantePago.ComprobanteBookId, OperacionPagoInfo.Id)

                        End If

                        If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_2 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_3 OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33 Then
                            Dim QRCodeBAL As New CLS_QRCodeBAL
                            QRCodeBAL.ConnectionString = ConnectionString
                        End If

                        ' For CFD 3.3 it notifies through FoliosControlInfo, which was loaded
                        ' above. Other versions notify through the serie.
                        If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD_33 Then

                            ' Notifies about remaining stamps for CFD 3.3. Other versions notify
                            ' about remaining folios in the serie, using the folio just consumed.
                            FoliosControlBAL.NotifyCantidadFolios(FoliosControlInfo, EstuderConfig)
                        Else
                            serieBAL.NotifyCantidadFolios(Folio, SerieInfo, EstuderConfig)
                        End If
                    End If

                    ' With SaveComprobante False the voucher is returned unsaved and the
                    ' transaction is never committed.
                    ' Addenda errors caught earlier are raised here, after the voucher is
                    ' committed when SaveComprobante is True, so the caller gets an exception
                    ' even though the invoice exists. Only the last addenda error survives.
                    If Not String.IsNullOrEmpty(ExceptionMsg) Then Throw New Exception(ExceptionMsg)
                    Return ObjectComprobante
                Else
                    Throw New Exception("No se obtuvo el comprobante (PAC)")
                End If

            Catch ex As Exception
                ' Rolls back once and sets cmd to Nothing, so the outer handler skips a second
                ' rollback. Rollback errors are swallowed so the original exception is the one
                ' rethrown.
                If Not cmd Is Nothing AndAlso Not cmd.Transaction Is Nothing Then
                    Try
                        cmd.RollBackTransaction()
                        cmd.Dispose()
                        cmd = Nothing
                    Catch
                    End Try
                End If
                Throw ex
            End Try

        Catch ex As Exception
            If Not cmd Is Nothing AndAlso Not cmd.Transaction Is Nothing Then
                Try
                    cmd.RollBackTransaction()
                    cmd.Dispose()
                    cmd = Nothing
                Catch
                End Try
            End If
            ' Every failure reaches the caller with the "Error al crear el CFD:" prefix. Errors
            ' from the inner block arrive here already rethrown, so only their message is kept.
            Throw New Exception(String.Format("Error al crear el CFD: {0}", ex.Message))
        Finally
            ' Disposes a transaction command that was neither committed nor rolled back, such as
            ' after an unsaved return when SaveComprobante is False.
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
        Return ObjectComprobante

    End Function

End Class
