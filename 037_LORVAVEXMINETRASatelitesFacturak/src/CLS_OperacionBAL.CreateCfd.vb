' Generates a CFD invoice for an operation, optionally stamps it through a PAC, and optionally
' stores it. Control runs from prefactura validation and an optional duplicate check, through
' loading the general configuration, company, active certificate and series folio, to building a
' comprobante object whose type follows the configured CFD version, which is then sealed with the
' matching CFDLib generator. The sealed XML goes to the PAC chosen for the issuer RFC, and
' addendas are attached before or after stamping. The result is then mapped onto a
' CLS_ComprobanteInfo. Series lookup, invoice control and the final save share one SQL
' transaction, which is committed only when SaveComprobante is true; Guardata import, immediate
' payment and folio notices run after that commit. The method reads and writes the global
' gGeneralConfig, so the decimals and PAC choice it sets remain for later calls.
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Security.Cryptography
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Xml.Serialization
Imports LORVAVEX.EVRERA.Funciones
Imports CFDLib
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction
Imports CFDLib.Entities.Cfd33
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports itextsharp
Imports itextsharp.pdf

Partial Public Class CLS_OperacionBAL

       ''' <summary>
       ''' Returns either an existing non-cancelled comprobante found by the duplicate check or the
       ''' newly built one. Any exception raised inside the outer Try reaches the caller re-wrapped,
       ''' with a message that starts with the method name and includes the inner stack trace.
       ''' </summary>
       Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo,
                                                 ByVal SaveComprobante As Boolean,
                                                 ByVal VerifyExistingComprobante As Boolean, _
                                                 ByVal UserInvoiceControl As Boolean, ByVal RegresarComprobanteExistente As Boolean) As CLS_ComprobanteInfo
           Dim ReturnValue As CLS_ComprobanteInfo = Nothing
           ' Declared outside the Try so that both catch blocks and the Finally can roll back and
           ' dispose it. It stays Nothing until the series lookup, so failures before that point
           ' have no transaction to undo.
           Dim _sccwt As CLS_SqlCommandWithTransaction = Nothing
           ' Holds the message of the last failing addenda step. Addenda errors do not stop
           ' generation; they are rethrown only after the comprobante has been saved and
           ' committed.
           Dim _ErrAddenda As String = String.Empty

           Try

               Dim OperacionBal As New CLS_OperacionBAL With {.ConnectionString = ConnectionString}
               ' Validation runs before any lookup or transaction, so an invalid prefactura fails
               ' without touching folios or invoice control.
               If OperacionBal.EsPrefacturaValida(OperacionInfo) = False Then
                   Throw New Exception("No es posible generar el CFD debido a que su prefactura es inválida.")
               End If

               Dim ComprobanteBal As New BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
               Dim ExistingCfd As CLS_ComprobanteInfo = Nothing

               If VerifyExistingComprobante Then
                   ExistingCfd = ComprobanteBal.GetComprobante(OperacionInfo.FolioSerie, _
                                                              OperacionInfo.Id,
                                                              12)
               End If

               ' With an existing, non-cancelled comprobante, its control number is wrapped in
               ' asterisks (for example "A17" becomes "***A17***"), its serie, folio and date are
               ' copied back into OperacionInfo, and it is returned. Exit Try jumps through the
               ' Finally straight to Return, so no new CFD is created.
               If VerifyExistingComprobante AndAlso ExistingCfd IsNot Nothing Then
                   If Not ExistingCfd.IsCancelled Then
                       ExistingCfd.NumeroControl = String.Format("***{0}***", ExistingCfd.NumeroControl)
                       If VerifyExistingComprobante AndAlso ExistingCfd IsNot Nothing Then
                           OperacionInfo.FolioSerie = ExistingCfd.FolioSeries
                           OperacionInfo.FolioNumber = ExistingCfd.FolioNumber
                           OperacionInfo.InvoiceDate = ExistingCfd.InvoiceDate
                           ReturnValue = ExistingCfd

                           Exit Try
                       End If
                   End If
                   ' Only reached when the existing comprobante is cancelled. Carrying the flag
                   ' into OperacionInfo skips the invoice control insert and marks the new
                   ' comprobanteFiscal as cancelled, and a fresh CFD is generated.
                   OperacionInfo.IsCancelled = ExistingCfd.IsCancelled
               End If

               Dim EstuderCC As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
               ' CC supplies the proxy settings for the CFDLib configuration and is handed to the
               ' certificate expiration and folio quantity notifications.
               Dim CC As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = EstuderCC.GetConfig

               ' gGeneralConfig is shared global state loaded once on first use. This method later
               ' overwrites its NoDecimalesCFD and possibly its PSECFDI, which affects every later
               ' call.
               If gGeneralConfig Is Nothing Then
                   Dim generalBAL As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                   gGeneralConfig = generalBAL.LoadGeneralConfiguracion
               End If
               Dim company As New CLS_CompaniaBAL With {.ConnectionString = ConnectionString}
               Dim companyinfo As CLS_CompaniaInfo = company.GetCompaniaInfo()
               If companyinfo Is Nothing Then Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
               Dim certBal As New CLS_CertificadoBAL With {.ConnectionString = ConnectionString, .TempPath = TempPath}
               ' The certificate is chosen for the operation's InvoiceDate.
               ' RestoreCertificadoFileFromDb yields the key file that is later passed to the
               ' generator as cfdKeyFilePath, so it must run before generation.
               Dim certInfo As CLS_CertificadoInfo = certBal.GetCertificadoActivo(OperacionInfo.InvoiceDate)
               If certInfo Is Nothing Then Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
               certInfo.ResultKeyFile = certBal.RestoreCertificadoFileFromDb(certInfo)
               certBal.NotifyCertificateExpiration(certInfo, CC)

               Me.BookSeries = Me.OperacionDAO.GetSeriesBookId()

               Dim serieInfo As CLS_SerieInfo

               ' From here on, the series lookup, the folios control read, the invoice control
               ' insert, the comprobante save and SetAsProcessed all run on this one transaction.
               _sccwt = New CLS_SqlCommandWithTransaction(ConnectionString)
               Dim serieBal As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
               serieInfo = serieBal.GetSerieFolio(OperacionInfo.FolioSerie, OperacionInfo.FolioNumber, _sccwt, False)

               If serieInfo Is Nothing Then
                   Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.FolioSerie))
               End If

               Dim _FoliosControlBal As New BusinessLayer.CLS_FoliosControlBAL() With {.ConnectionString = ConnectionString}
               Dim _FoliosControlInfo As New CLS_FoliosControlInfo()

               ' Only the AnexoVigesimo version uses the purchased folio pool. Consumed equal to
               ' purchased still passes; for example, 100 of 100 passes and 101 of 100 throws, as
               ' does a missing control record.
               If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo Then
                   _FoliosControlInfo = _FoliosControlBal.GetFoliosControl(_sccwt)

                   If (_FoliosControlInfo Is Nothing OrElse _FoliosControlInfo.FolioConsumidos > _FoliosControlInfo.FoliosComprados) Then
                       Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                   End If
               End If

               Dim CurrentFolio As Long
               ' An explicit folio on the operation wins; otherwise the series' NextFolio is used.
               ' For example, FolioNumber 0 with NextFolio 57 gives CurrentFolio 57.
               If OperacionInfo.FolioNumber > 0 Then
                   CurrentFolio = OperacionInfo.FolioNumber
               Else
                   CurrentFolio = serieInfo.NextFolio
               End If

               Dim _InvoiceControlBal As New CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}

               ' Registers the folio in invoice control inside the transaction. It is marked
               ' processed only after a successful save, so a folio that was inserted but never
               ' processed marks an unfinished attempt.
               If UserInvoiceControl And Not OperacionInfo.IsCancelled Then
                   _InvoiceControlBal.Insert(serieInfo.Serie, CurrentFolio, serieInfo.Rfc, _sccwt)
               End If

               Dim CFDIMonedaBal As New Business.CLS_CFDIMonedaBAL
               Dim NumDecimalesCFD As Int32 = 2
               ' The decimals come from the currency, replacing the initial 2, and are also
               ' written into the global configuration.
               NumDecimalesCFD = CFDIMonedaBal.Decimales(OperacionInfo.Moneda)
               gGeneralConfig.NoDecimalesCFD = NumDecimalesCFD

               ' SellarComprobante starts True and is cleared only for series whose TimbraFactura
               ' is "N".
               Dim _Configuracion As CFDLib.Entities.ConfiguracionEntity = New CFDLib.Entities.ConfiguracionEntity With {
                   .CantidadDecimalesEnCFD = NumDecimalesCFD,
                   .HideExchangeRate = gGeneralConfig.HideExchangeRateXML,
                   .SellarComprobante = True,
                   .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador), PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador)),
                   .SendToMinetra = gGeneralConfig.SendCFDIToMinetra
               }

               ' In production, the Konesh credentials are the stored values passed through
               ' PROCNASA.Funciones.Decodifica_; otherwise fixed literals are used. The proxy
               ' settings always come from CC.
               With _Configuracion
                   .Konesh_token = (IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_token), "TKN_LORVAVEX_TEST"))
                   .Konesh_cuenta = (IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), "CTA_LORVAVEX_TEST"))
                   .Konesh_usuario = (IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), "USR_LORVAVEX_TEST"))
                   .Konesh_password = (IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_password), "PSW_LORVAVEX_TEST"))
                   .IsProxy = CC.IsProxy
                   .ProxyServer = CC.ProxyServer
                   .ProxyPort = CC.ProxyPort
                   .ProxyUser = CC.ProxyLogin
                   .ProxyPassword = CC.ProxyPass
               End With

               ' Yen is forced to 0 decimals only in the CFDLib configuration. The global
               ' NoDecimalesCFD keeps the value returned by Decimales.
               If OperacionInfo.Moneda = "JPY" Then
                   _Configuracion.CantidadDecimalesEnCFD = 0
               End If

               ' By operator precedence, PAC credentials are required for SolucionFactibleBatch
               ' only in production, but always for FacturaInteligente and FactureHoy. The check
               ' uses the PSECFDI value as it stands before the per-RFC override made after
               ' sealing.
               If (gGeneralConfig.CFDIEnProduccion AndAlso gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactibleBatch) _
               Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FacturaInteligente _
               Or gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FactureHoy Then

                   Dim PacBal = New BusinessLayer.CLS_ConfiguracionPacBAL
                   Dim PacInfo As EntityObjects.CLS_ConfiguracionPacInfo = PacBal.GetConfiguracionPAC

                   If PacInfo IsNot Nothing Then
                       _Configuracion.UsuarioPAC = PacInfo.Usuario
                       _Configuracion.PasswordPAC = PacInfo.Password
                   Else
                       Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                   End If

               End If

               Dim certificadoCFD As New CFDLib.Entities.CertificadoEntity
               With certificadoCFD
                   .Active = certInfo.Active
                   .Data = certInfo.Data
                   .SerialNumber = certInfo.SerialNumber
                   .ValidFrom = certInfo.ValidFrom
                   .ValidTo = certInfo.ValidTo
                   .PrivateKeyLength = certInfo.PrivateKeyLength
               End With

               Dim folio As New CFDLib.Entities.FoliosEntity
               With folio
                   .ApprovalNumber = serieInfo.ApprovalNumber
                   .ApprovalYear = serieInfo.ApprovalYear
                   .FirstFolio = serieInfo.FirstFolio
                   .LastFolio = serieInfo.LastFolio
                   ' The generator receives the resolved CurrentFolio rather than the series'
                   ' stored NextFolio, so an explicit folio on the operation is honoured.
                   .NextFolio = CurrentFolio
                   .Rfc = serieInfo.Rfc
                   .SerialKey = serieInfo.SerialKey
                   .Serie = serieInfo.Serie

                   ' Outside AnexoVigesimo, the series range bounds the folio. For example,
                   ' LastFolio 500 with CurrentFolio 501 throws.
                   If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo AndAlso .NextFolio > .LastFolio Then
                       Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", serieInfo.Serie))
                   End If
               End With

               ' comprobanteFiscal is late-bound: a 3.3 comprobante for AnexoVigesimo and the
               ' older model otherwise. Members such as Emisor.RFC, Fecha and Impuestos are
               ' resolved at run time.
               Dim comprobanteFiscal As Object
               Dim modProd As String = String.Empty

               If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo Then
                   comprobanteFiscal = Convert2Comprobante33(OperacionInfo, companyinfo, AddendaInfo)
               Else
                   comprobanteFiscal = Convert2Comprobante(OperacionInfo, companyinfo, AddendaInfo)
               End If

               ' This runs after the folio entity and comprobante are built and before sealing, so
               ' whatever it changes in folio or OperacionInfo reaches generation.
               GetModificacionesEspecialesXCliente(comprobanteFiscal.Emisor.RFC, serieInfo.Serie, folio, OperacionInfo)

               If (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo _
                   OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Edicom _
                   OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Xpress) AndAlso Not gGeneralConfig.CFDIEnProduccion Then
               End If

               ' A series with TimbraFactura "N" is neither sealed nor sent to a PAC later; its
               ' XML is stored exactly as the generator returns it.
               If serieInfo.TimbraFactura = "N" Then
                   _Configuracion.SellarComprobante = False
               End If

               Try
                   Dim cfdKeyFilePath As String = certInfo.ResultKeyFile
                   Dim cfdFile As String


                   ' The generator writes the XML to factura.xml inside TempPath.
                   cfdFile = String.Format("{0}\factura.xml", TempPath)


                   Dim cfdResult As CFDLib.Entities.CfdEntity = Nothing
                   ' Edicom and Xpress use CFD3, AnexoVigesimo uses CFD33 with the production
                   ' flag, and every other version uses the base CFD generator. All of them
                   ' receive the same certificate, folio, key file and configuration.
                   Select Case gGeneralConfig.CFDVersion
                       Case CLS_GeneralConfigInfo.eCFDVersion.Edicom,
                            CLS_GeneralConfigInfo.eCFDVersion.Xpress
                           Dim cc3 As New CFDLib.CFD3
                           cfdResult = cc3.GeneraFacturaEx(certificadoCFD, folio, comprobanteFiscal, cfdKeyFilePath, cfdFile, _Configuracion)
                       Case CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo
                           Dim cfdv33 As New CFDLib.CFD33
                           cfdResult = cfdv33.GeneraFacturaEx(certificadoCFD, folio, comprobanteFiscal, cfdKeyFilePath, cfdFile, _Configuracion, gGeneralConfig.CFDIEnProduccion)
                       Case Else
                           Dim cc As New CFDLib.CFD
                           cfdResult = cc.GeneraFacturaEx(certificadoCFD, folio, comprobanteFiscal, cfdKeyFilePath, cfdFile, _Configuracion)
                   End Select

                   ' The result takes its Fecha from comprobanteFiscal, which is also the source
                   ' of InvoiceDate for the stored comprobante.
                   cfdResult.Fecha = comprobanteFiscal.Fecha

                   'Identifica si es cancelado
                   comprobanteFiscal.IsCancelled = OperacionInfo.IsCancelled

                   ' First addenda pass: only complement-type addendas (AddendaComplemento = 1)
                   ' are applied here, before stamping, so they are part of what the PAC receives.
                   ' TipoComprobante 0 matches any operation type.
                   Try
                       If Not AddendaInfo Is Nothing Then
                           If AddendaInfo.AddendaComplemento = 1 AndAlso (AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.TipoOperacion) Then
                               GetAddendaToCfd(cfdResult, OperacionInfo, AddendaInfo)
                           End If
                       End If
                   Catch ex As Exception
                       _ErrAddenda = ex.Message
                   End Try

                   If serieInfo.TimbraFactura = "N" Then
                   Else
                       Dim FacturakSP As New BusinessLayer.CLS_FacturakServiceProxy
                       ' The PAC configured for the issuer RFC overrides the global provider: "0"
                       ' to "7" map to specific providers, "-1" keeps the current one, and any
                       ' other value leaves PSECFDI unchanged but still saves the configuration.
                       Dim ConfigPac As String = FacturakSP.GetPACByRFC(comprobanteFiscal.Emisor.RFC.Trim.ToUpper)
                       If ConfigPac <> "-1" Then
                           Select Case ConfigPac
                               Case "0"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Edicom
                               Case "1"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.IKonesh
                               Case "2"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.IEcodex
                               Case "3"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactibleBatch
                               Case "4"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ComercioDigitalHTML
                               Case "5"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FacturaInteligente
                               Case "6"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                               Case "7"
                                   gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Xpress
                           End Select
                           Dim GeneralConfigBal As New CLS_GeneralConfigBAL
                           GeneralConfigBal.Save(gGeneralConfig)
                       End If

                       ' Keeps the sealed XML from before stamping, because some providers return
                       ' only the stamp fragment, which must be spliced into this XML.
                       Dim CFDResultTimbre As String = cfdResult.CFDXML

                       If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Edicom Or
                           gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Xpress Or
                           gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo Then
                           ' Late-bound sealer: CFD33 for AnexoVigesimo, CFD3 for Edicom and
                           ' Xpress. A PSECFDI not listed in the Select leaves cfdResult as sealed
                           ' but unstamped.
                           Dim SellarComprobante As Object = IIf(gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo, New CFDLib.CFD33, New CFDLib.CFD3)

                           Select Case gGeneralConfig.PSECFDI
                               Case CLS_GeneralConfigInfo.ePSECFDI.Edicom
                                   cfdResult = SellarComprobante.CertifyInvoiceWithEdicom(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                               Case CLS_GeneralConfigInfo.ePSECFDI.IEcodex
                                   cfdResult = SellarComprobante.CertifyInvoiceWithEcodexEx(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                               Case CLS_GeneralConfigInfo.ePSECFDI.IKonesh
                                   cfdResult = SellarComprobante.CertifyInvoiceWithKonesh(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                               Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactibleBatch
                                   cfdResult = SellarComprobante.CertifyInvoiceWithSolucionFactible(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                               Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigitalHTML
                                   cfdResult = SellarComprobante.CertifyInvoiceWithComercioDigitalHTML(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                               Case CLS_GeneralConfigInfo.ePSECFDI.FacturaInteligente
                                   cfdResult = SellarComprobante.CertifyInvoiceWithFacturaInteligente(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                               Case CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                                   cfdResult = SellarComprobante.CertifyInvoiceWithFactureHoy(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                               Case CLS_GeneralConfigInfo.ePSECFDI.Xpress
                                   cfdResult = SellarComprobante.CertifyInvoiceWithInvoiceOne(comprobanteFiscal, cfdResult, _Configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)
                           End Select
                       End If

                       ' When the provider returns only the stamp, such as
                       ' "<tfd:TimbreFiscalDigital .../>", the closing "</cfdi:Comprobante>" of
                       ' the pre-stamp XML is replaced with
                       ' "<cfdi:Complemento><tfd:TimbreFiscalDigital
                       ' .../></cfdi:Complemento></cfdi:Comprobante>".
                       If cfdResult.CFDXML.StartsWith("<tfd:") Then
                           cfdResult.CFDXML = CFDResultTimbre.Replace("</cfdi:Comprobante>", String.Format("<cfdi:Complemento>{0}</cfdi:Complemento></cfdi:Comprobante>", cfdResult.CFDXML))
                       End If
                   End If

                   ' Second addenda pass: non-complement addendas are added after stamping, so
                   ' they are not part of the stamped content. The operation-type filter matches
                   ' the first pass.
                   Try
                       If Not AddendaInfo Is Nothing Then
                           If Not (AddendaInfo.AddendaComplemento = 1) AndAlso (AddendaInfo.TipoComprobante = 0 Or AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.TipoOperacion) Then
                               GetAddendaToCfd(cfdResult, OperacionInfo, AddendaInfo)
                           End If
                       End If
                   Catch ex As Exception
                       _ErrAddenda = ex.Message
                   End Try

                   If cfdResult IsNot Nothing Then

                       Dim comprobanteCFD As New CLS_ComprobanteInfo
                       comprobanteCFD.CertificateSerialNumber = cfdResult.NoCertificado
                       comprobanteCFD.CFDXML = cfdResult.CFDXML.Trim
                       comprobanteCFD.DigitalSeal = cfdResult.Sello
                       comprobanteCFD.FolioApprovalNumber = cfdResult.ApprovalNumber
                       comprobanteCFD.FolioApprovalYear = cfdResult.ApprovalYear
                       comprobanteCFD.FolioSeries = cfdResult.Serie
                       comprobanteCFD.FolioNumber = cfdResult.Folio
                       comprobanteCFD.OriginalString = cfdResult.CadenaOriginal
                       comprobanteCFD.Version = cfdResult.Version
                       ' A Paridad of zero or less becomes 1 before the amounts are converted, so
                       ' totals are never zeroed. For example, Total 116 with Paridad 0 stays 116,
                       ' and with Paridad 20 it becomes 2320.
                       If OperacionInfo.Paridad <= 0 Then
                           OperacionInfo.Paridad = 1
                       End If
                       comprobanteCFD.InvoiceDate = comprobanteFiscal.Fecha
                       comprobanteCFD.ReceptorRfc = comprobanteFiscal.Receptor.RFC
                       comprobanteCFD.ReceptorName = comprobanteFiscal.Receptor.Nombre
                       comprobanteCFD.EmisorRFC = comprobanteFiscal.Emisor.RFC
                       comprobanteCFD.EmisorName = comprobanteFiscal.Emisor.Nombre
                       comprobanteCFD.Email = OperacionInfo.Receptor.Email
                       comprobanteCFD.Descuento = comprobanteFiscal.Descuento * OperacionInfo.Paridad
                       comprobanteCFD.Iva = comprobanteFiscal.Impuestos.TotalImpuestosTraslados * OperacionInfo.Paridad
                       ' Retentions are copied as stored on the operation, without multiplying by
                       ' Paridad.
                       comprobanteCFD.IvaRetenido = OperacionInfo.IvaRetenido
                       comprobanteCFD.IsrRetenido = OperacionInfo.IsrRetenido
                       comprobanteCFD.SubTotal = comprobanteFiscal.SubTotal * OperacionInfo.Paridad
                       comprobanteCFD.Descuento = OperacionInfo.DescuentoImporte
                       comprobanteCFD.Total = comprobanteFiscal.Total * OperacionInfo.Paridad
                       comprobanteCFD.IsCancelled = False
                       comprobanteCFD.IsSent = False
                       comprobanteCFD.OperationType = OperacionInfo.TipoComprobante.Id
                       comprobanteCFD.OperationBookId = serieInfo.BookId
                       comprobanteCFD.OperationId = OperacionInfo.Id
                       comprobanteCFD.SerieId = serieInfo.Id
                       comprobanteCFD.Impresiones = OperacionInfo.Impresiones
                       comprobanteCFD.IsEspecial = OperacionInfo.IsEspecial
                       ' Marked paid only when CondicionesPago equals "CONTADO", ignoring case.
                       comprobanteCFD.IsPaid = (String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0)
                       comprobanteCFD.NumeroControl = OperacionInfo.NumeroControl
                       comprobanteCFD.NumeroOrden = OperacionInfo.NumeroOrden
                       comprobanteCFD.NumeroRemision = OperacionInfo.NumeroRemision
                       comprobanteCFD.Departamento = OperacionInfo.Departamento
                       comprobanteCFD.Moneda = OperacionInfo.Moneda
                       comprobanteCFD.Paridad = OperacionInfo.Paridad
                       comprobanteCFD.LugarExpedicion = comprobanteFiscal.LugarExpedicion
                       ' InfoAduanaInBookCFDs returns the instance that is used from here on, so
                       ' it must be reassigned rather than called for its side effects.
                       comprobanteCFD = InfoAduanaInBookCFDs(comprobanteCFD, OperacionInfo)

                       If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Edicom OrElse
                           gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Xpress OrElse
                           gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo Then

                           ' Stamp data exists only after a successful PAC call. OriginalStringSAT
                           ' is built as ||1.0|UUID|FechaTimbrado|selloCFD|noCertificadoSAT||,
                           ' with the date formatted as yyyy-MM-ddTHH:mm:ss.
                           If cfdResult.TimbreFiscalDigital IsNot Nothing Then

                               comprobanteCFD.UUID = cfdResult.TimbreFiscalDigital.UUID
                               comprobanteCFD.FechaTimbrado = cfdResult.TimbreFiscalDigital.FechaTimbrado
                               comprobanteCFD.CertificadoSAT = cfdResult.TimbreFiscalDigital.noCertificadoSAT
                               comprobanteCFD.DigitalSealSAT = cfdResult.TimbreFiscalDigital.selloSAT
                               comprobanteCFD.TotalEnLetras = NumeroALetra(comprobanteCFD.Total)
                               comprobanteCFD.TimbreDigital = cfdResult.TimbreFiscalDigital.selloSAT
                               comprobanteCFD.OriginalStringSAT = String.Format("||{0}|{1}|{2}|{3}|{4}||", "1.0", cfdResult.TimbreFiscalDigital.UUID, cfdResult.TimbreFiscalDigital.FechaTimbrado.ToString("yyyy-MM-ddTHH:mm:ss"), cfdResult.TimbreFiscalDigital.selloCFD, cfdResult.TimbreFiscalDigital.noCertificadoSAT)
                           End If

                       End If

                       comprobanteCFD.ClaveCliente = OperacionInfo.Receptor.ClaveCliente
                       If OperacionInfo.IDCliente > 0 Then comprobanteCFD.IDCliente = OperacionInfo.IDCliente

                       ' The provider recorded on the comprobante is the one in effect after the
                       ' per-RFC override. Values not listed leave the property at its default.
                       If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Edicom Or
                           gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Xpress Or
                           gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo Then
                           Select Case gGeneralConfig.PSECFDI
                               Case CLS_GeneralConfigInfo.ePSECFDI.Edicom
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Edicom
                               Case CLS_GeneralConfigInfo.ePSECFDI.IEcodex
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.IEcodex
                               Case CLS_GeneralConfigInfo.ePSECFDI.IKonesh
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.IKonesh
                               Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactibleBatch
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactibleBatch
                               Case CLS_GeneralConfigInfo.ePSECFDI.ComercioDigitalHTML
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ComercioDigitalHTML
                               Case CLS_GeneralConfigInfo.ePSECFDI.FacturaInteligente
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FacturaInteligente
                               Case CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                               Case CLS_GeneralConfigInfo.ePSECFDI.Xpress
                                   comprobanteCFD.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.Xpress
                           End Select
                       End If

                       If Not String.IsNullOrEmpty(OperacionInfo.TipoRelacionCFDIRelacionado) Then comprobanteCFD.EstatusRelacion = True

                       ' When SaveComprobante is false, nothing is saved or committed here and the
                       ' operation is not updated, but the built comprobante is still returned.
                       If SaveComprobante Then
                           ' An empty series name is forced into the stored FolioSeries, whatever
                           ' the generator reported.
                           If serieInfo.Serie = "" Then comprobanteCFD.FolioSeries = ""
                           Dim ComprobanteBLL As New BusinessLayer.CLS_ComprobanteBAL With {.ConnectionString = ConnectionString}
                           ComprobanteBLL.Save(comprobanteCFD, _sccwt, Date.MinValue)

                           If UserInvoiceControl Then
                               _InvoiceControlBal.SetAsProcessed(serieInfo.Serie, CurrentFolio, serieInfo.Rfc, _sccwt)
                           End If

                           'Commit de la transaccion para asegurar la generacion del CFD.
                           _sccwt.CommitTransaction()
                           _sccwt.Dispose()

                           ' The saved identifiers, including ComprobanteBookId and Id assigned by
                           ' Save, are copied back to the operation before UpdateStatusGenerado
                           ' persists its generated status.
                           OperacionInfo.FolioSerie = comprobanteCFD.FolioSeries
                           OperacionInfo.FolioNumber = comprobanteCFD.FolioNumber
                           OperacionInfo.InvoiceDate = comprobanteCFD.InvoiceDate
                           OperacionInfo.CfdBookId = comprobanteCFD.ComprobanteBookId
                           OperacionInfo.CfdId = comprobanteCFD.Id
                           OperacionInfo.UUID = comprobanteCFD.UUID
                           OperacionInfo.FechaTimbrado = comprobanteCFD.FechaTimbrado
                           OperacionInfo.IsPaid = comprobanteCFD.IsPaid
                           OperacionInfo.IsCancelled = comprobanteCFD.IsCancelled
                           OperacionInfo.CancelledOn = comprobanteCFD.CancelledOn
                           OperacionInfo.IsGenerated = True
                           OperacionInfo.BookId = serieInfo.BookId
                           OperacionInfo.Version = comprobanteCFD.Version

                           m_OperacionDAO = New CLS_OperacionDAO With {.ConnectionString = ConnectionString}
                           m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "")

                           Try
                               ' The Guardata connection string is cached globally. It is resolved
                               ' first by project name and then, if still blank, through the
                               ' license service project (from the system, falling back to
                               ' GetProject).
                               If String.IsNullOrEmpty(gGuardataConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                   gGuardataConnectionString = FindProjectSinfGuardata("Guardata")

                                   If String.IsNullOrWhiteSpace(gGuardataConnectionString) Then
                                       Dim lsCHK As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                                       lsCHK.LicenseServiceActive()

                                       Dim lsCHK_Proy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                                       Dim lsCHK_Proyecto As CLS_ProjectInfo = lsCHK_Proy.GetProjectFromSys(gGeneralConfig.IdGuardataProject)
                                       If lsCHK_Proyecto Is Nothing Then lsCHK_Proyecto = lsCHK.GetProject(gGeneralConfig.IdGuardataProject)

                                       gGuardataConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(lsCHK_Proyecto.EbookServer, lsCHK_Proyecto.EbookUser, _
                                                                                                                     lsCHK_Proyecto.EbookPassword, lsCHK_Proyecto.EbookDatabase)
                                   End If
                               End If

                               ' The import is keyed by UUID, so an unstamped comprobante sends an
                               ' empty or missing UUID.
                               If Not String.IsNullOrEmpty(gGuardataConnectionString) AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                   Dim lL2G As New Business.CLS_IoXMLBAL.CLS_Interface2GuardataCore
                                   lL2G.StartImportation(comprobanteCFD.UUID, gGuardataConnectionString, "Clientes")
                               End If
                           Catch ex As Exception
                               ' Guardata failures are only logged to the bitacora under the
                               ' current user and never stop the method, because the CFD is
                               ' already committed.
                               Dim lsBitac As New CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora
                               lsBitac.PushBitacora(PROCNASA.GLOBAL.gUsuario.ID, CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Importacion, ex.Message)

                           End Try

                           'Generación de Pago inmediato 
                           If OperacionInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso AndAlso OperacionInfo.GenPago Then
                               Dim RecepcionPagosBal As New CLS_RecepcionPagosBAL
                               Dim PagoInfo As CLS_Pago = RecepcionPagosBal.InsPagoInmediato(OperacionInfo)

                               Dim pagos As New List(Of CLS_Pago)
                               pagos.Add(PagoInfo)

                               Dim operacionpago As CLS_OperacionInfo = RecepcionPagosBal.CreateOperacionPago(OperacionInfo.ExpedidoEn.CodigoPostal,
                                                                        OperacionInfo.Receptor.Rfc, OperacionInfo.Receptor.RazonSocial, OperacionInfo.ResidenciaFiscal,
                                                                        OperacionInfo.NumRegIdTrib, String.Empty, String.Empty, Nothing, String.Empty)
                               If OperacionInfo.IDCliente > 0 Then operacionpago.IDCliente = OperacionInfo.IDCliente

                               Dim _ComprobanteInfoPago As CLS_ComprobanteInfo = RecepcionPagosBal.CreateCfdSinTimbrar(operacionpago, RecepcionPagosBal.ConvertPagotoCFDPago(pagos), TempPath)

                               Dim _IdCliente As Integer = OperacionInfo.IDCliente

                               ' idCxCProcesoDeContabilizacion 0 uses the standard policy and 2
                               ' uses the DorlaTix policy. Value 1 and any other value generate no
                               ' policy, which leaves cxcFolioPoliza unset.
                               If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                                   operacionpago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago(PagoInfo, False, _IdCliente)
                               Else
                                   Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                                       Case 1
                                       Case 2
                                           operacionpago.cxcFolioPoliza = RecepcionPagosBal.GenerarPolizaPago_DorlaTix(PagoInfo, False, _IdCliente)
                                   End Select
                               End If

                               ' Save returns the new payment Id, which must be stored before
                               ' UpdatePagoGen links the payment to the payment comprobante.
                               pagos(0).Id = RecepcionPagosBal.Save(pagos)

                               m_OperacionDAO.UpdateFolioPolizaCXC(operacionpago, operacionpago.IsCancelled)

                               If _ComprobanteInfoPago IsNot Nothing Then RecepcionPagosBal.UpdatePagoGen(pagos(0).Id, _ComprobanteInfoPago.Id, _ComprobanteInfoPago.ComprobanteBookId, operacionpago.Id)

                           End If

                           If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Edicom OrElse
                               gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Xpress OrElse
                               gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.AnexoVigesimo Then

                               Dim QRBal As New BusinessLayer.CLS_QRCodeBAL With {.ConnectionString = ConnectionString}

                           End If

                           ' Version comes from the saved comprobante. A "3.3" comprobante reports
                           ' on the purchased folio pool read earlier; any other version reports
                           ' on the series' remaining folios for CurrentFolio.
                           If OperacionInfo.Version = "3.3" Then
                               _FoliosControlBal.NotifyCantidadFolios(_FoliosControlInfo, CC)
                           Else
                               serieBal.NotifyCantidadFolios(CurrentFolio, serieInfo, CC)
                           End If

                           ' Raised after the commit, so the caller gets an exception even though
                           ' the invoice, its operation status and any payment are already stored.
                           If Not String.IsNullOrEmpty(_ErrAddenda) Then Throw New Exception(_ErrAddenda)
                       End If

                       ReturnValue = comprobanteCFD

                       Exit Try
                   Else
                       Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                   End If

               Catch ex As Exception
                   ' Rolls back only while a transaction is still open. Rollback errors are
                   ' swallowed so that the original exception is the one rethrown.
                   If _sccwt IsNot Nothing AndAlso _sccwt.Transaction IsNot Nothing Then
                       Try
                           _sccwt.RollBackTransaction()
                           _sccwt.Dispose()
                           _sccwt = Nothing
                       Catch ex1 As Exception
                       End Try
                   End If

                   Throw ex
               End Try

           Catch ex As Exception
               ' Same rollback for failures outside the generation block, followed by wrapping. An
               ' exception rethrown from the inner catch is therefore wrapped here once more.
               If _sccwt IsNot Nothing AndAlso _sccwt.Transaction IsNot Nothing Then
                   Try
                       _sccwt.RollBackTransaction()
                       _sccwt.Dispose()

                       _sccwt = Nothing
                   Catch ex1 As Exception

                   End Try
               End If

               Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
           Finally
               ' Disposes the transaction on every path, including the early return of an existing
               ' comprobante and the non-saving path, which never commits.
               If _sccwt IsNot Nothing Then
                   _sccwt.Dispose()
                   _sccwt = Nothing
               End If
           End Try
           Return ReturnValue
       End Function

   End Class
