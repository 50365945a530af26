' Builds a CFDI 3.3 payment-receipt document (Recepción de Pagos complement, version 1.0) from an
' operation and a list of payments, and returns its data as a comprobante record. Work moves in
' order: the shared general configuration is loaded, then the company, the active certificate and
' its key file, the series and the purchased-folio check. Configuration, certificate and folio
' entities are then built for the external CFD library, which seals and writes the XML under the
' application startup folder. An optional addenda is attached, and the library result is copied
' into a CLS_ComprobanteInfo. Any failure rolls back the open transaction if there is one, is
' written to the log and is rethrown wrapped.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Tools
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

''' <summary>
''' Manejador de Facturación
''' </summary>
''' <remarks>Gestiona información y operaciones relacionadas con la Facturación electrónica.</remarks>
Partial Public Class CLS_OperacionBAL

#Region "Generación de archivo CFD (Comprobante Fiscal Digital)"

#Region "Complemento de Comercio Exterior"
#End Region

#Region "Complemento Instituto Nacional Electoral (INE)"
#End Region


    ''' <summary>
    ''' <para>Generar un archivo CFDI. Complemento: Recepción de Pagos.</para>
    ''' <para>[Libreria de LORVAVEX]</para>
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Function GetFakeComprobantePrepago(ByVal OperacionInfo As CLS_OperacionInfo,
                                               ByVal Pagos As List(Of CFDLib.Entities.Complementos.RecepcionPagos.CLS_Pago),
                                               Optional AddendaInfo As CLS_AddendaInfo = Nothing,
                                               Optional p_ComprobanteInfo As CLS_ComprobanteInfo = Nothing)
        'Redefinimos la variable inicial para alcanzar a retornarla
        Dim InvoiceControl As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
        ' Receives the message of a failed addenda step so that the failure does not stop the
        ' document from being generated.
        Dim AddendaText As String = String.Empty
        'Para la transaccion sin conectar
        Dim oOperacionBAL As New CLS_OperacionBAL
        ' Every failure below is logged as FISCAL and rethrown with the prefix
        ' CreateCfdWithLORVAVEXLibrary2, so callers never see the original exception type.
        Try
            ' There is no As clause on the function, so callers receive the CLS_ComprobanteInfo
            ' built below typed as Object.
            Dim iComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
            Dim cfdi_ComprobanteInfo As CLS_ComprobanteInfo = Nothing
            ' The startup folder is the temp path for the restored certificate key and the place
            ' where factura.xml is written.
            Dim trailsLibrary As String = Application.StartupPath
            'Bandera que genera el archivo PDF
            Dim generatePdf As Boolean = True
            'Para que CFDI manejo la fecha de la operacion
            OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura
            ' This client configuration supplies the proxy settings for the library and the data
            ' used by the certificate-expiration notice.
            Dim certificateBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            Dim GeneralConfig As CLS_EstuderConfigurationInfo = certificateBAL.GetConfig()
            'Cargar configuración general si no existe
            If MOD_General.gGeneralConfig Is Nothing Then
                ' gGeneralConfig is a module-level value shared by all calls, and it is loaded
                ' only when still Nothing, so a later change to the stored configuration is not
                ' picked up here.
                Dim generalConfigBAL As New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                MOD_General.gGeneralConfig = generalConfigBAL.LoadGeneralConfiguracion()
            End If
            'Tomar datos de la compañia
            Dim companiaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
            Dim companiaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = companiaBAL.GetCompaniaInfo
            ' Without company data the comprobante cannot be converted, so the method stops before
            ' any certificate or series work.
            If companiaInfo Is Nothing Then
                Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
            End If
            '..
            'Obtener Certificado a Usar
            Dim certificadoBAL As New CLS_CertificadoBAL With {
                .ConnectionString = Me.ConnectionString,
                .TempPath = trailsLibrary
            }
            ' The certificate is chosen by the invoice date and not by the current date.
            Dim certificadoInfo As CLS_CertificadoInfo = certificadoBAL.GetCertificadoActivo(OperacionInfo.FechaFactura)
            'Si existe
            If certificadoInfo Is Nothing Then
                ' No certificate means nothing can be sealed, so generation stops here.
                Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            End If
            'Recuperar llave tmp del certificado
            certificadoInfo.ResultKeyFile = certificadoBAL.RestoreCertificadoFileFromDb(certificadoInfo)
            ' Runs after the key is restored and before any connection is opened, using the client
            ' configuration read above.
            certificadoBAL.NotifyCertificateExpiration(certificadoInfo, GeneralConfig)
            'Conecctar
            InvoiceControl = New LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
            '..
            'Obtener Serie
            Dim SerieDocumentoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL With {.ConnectionString = ConnectionString}
            Dim SerieDocumentoInfo As CLS_SerieInfo
            ' A series object already attached to the operation takes priority; only when it is
            ' absent is the series looked up by the FolioSerie text.
            If OperacionInfo.Serie Is Nothing Then
                SerieDocumentoInfo = SerieDocumentoBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)
            Else
                SerieDocumentoInfo = OperacionInfo.Serie
            End If
            'Verificar Compra de Folios
            Dim folioControlBAL As New CLS_FoliosControlBAL
            Dim control_Folio As New CLS_FoliosControlInfo
            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.v3_3 Then
                ' The purchased-folio check uses the InvoiceControl connection and applies only to
                ' version 3.3.
                control_Folio = folioControlBAL.GetFoliosControl(InvoiceControl)
                ' Only consumption strictly above the purchase fails: with 100 folios bought, 100
                ' consumed passes and 101 consumed throws.
                If control_Folio.FolioConsumidos > control_Folio.FoliosComprados Then
                    Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                End If
            End If
            'Generar CFDI
            Dim nextNumber As Integer
            ' The folio number is not allocated here; it comes from the operation and is used both
            ' as the library's NextFolio and as the comprobante's Folio.
            nextNumber = OperacionInfo.FolioNumber
            Dim invoiceControlBAL As CLS_InvoiceControlBAL = New CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}
            Dim CFDIMonedaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMonedaBAL
            ' A fixed 2-decimal precision is passed to the library through CantidadDecimalesEnCFD.
            Dim DecimalesEnCFD As Integer = 2

            '.. se envia la configuración
            Dim iConfig As CFDLib.Entities.ConfiguracionEntity = New CFDLib.Entities.ConfiguracionEntity With {
                 .CantidadDecimalesEnCFD = DecimalesEnCFD,
                 .HideExchangeRate = gGeneralConfig.HideExchangeRateXML,
                 .SellarComprobante = True,
                 .IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion,
                                     Funciones.Decodifica_(gGeneralConfig.IdIntegrador),
                                     Funciones.Decodifica_(gGeneralConfig.IdIntegrador)),
                 .SendToMinetra = gGeneralConfig.SendCFDIToMinetra,
                 .Konesh_token = IIf(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_token), "TKN_LORVAVEX_TEST"),
                 .Konesh_cuenta = IIf(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), "CTA_LORVAVEX_TEST"),
                 .Konesh_usuario = IIf(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), "USR_LORVAVEX_TEST"),
                 .Konesh_password = IIf(gGeneralConfig.CFDIEnProduccion, Funciones.Decodifica_(gGeneralConfig.Konesh_password), "PSW_LORVAVEX_TEST"),
                 .IsProxy = GeneralConfig.IsProxy,
                 .ProxyServer = GeneralConfig.ProxyServer,
                 .ProxyPort = GeneralConfig.ProxyPort,
                 .ProxyUser = GeneralConfig.ProxyLogin,
                 .ProxyPassword = GeneralConfig.ProxyPass
             }
            ' PAC user and password are required only when production mode is on and the PSE
            ' setting is ADD; in any other mode iConfig keeps no PAC credentials.
            If gGeneralConfig.CFDIEnProduccion AndAlso
                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ADD Then
                Dim configPacBAl As New CLS_ConfiguracionPacBAL
                Dim configPac As CLS_ConfiguracionPacInfo = configPacBAl.GetConfiguracionPAC()
                If configPac IsNot Nothing Then
                    iConfig.UsuarioPAC = configPac.Usuario
                    iConfig.PasswordPAC = configPac.Password
                Else
                    ' Production ADD without a PAC configuration stops here, before any document
                    ' is generated.
                    Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                End If

            End If

            ' Only certificate metadata is copied; the private key reaches the library separately
            ' as LlavePrivada.
            Dim iCert As New CFDLib.Entities.CertificadoEntity With {
                .Active = certificadoInfo.Active,
                .Data = certificadoInfo.Data,
                .SerialNumber = certificadoInfo.SerialNumber,
                .ValidFrom = certificadoInfo.ValidFrom,
                .ValidTo = certificadoInfo.ValidTo,
                .PrivateKeyLength = certificadoInfo.PrivateKeyLength
            }

            '..Realiza validaciones para las series
            Dim iFolio As New CFDLib.Entities.FoliosEntity With {
                .ApprovalNumber = SerieDocumentoInfo.ApprovalNumber,
                .ApprovalYear = SerieDocumentoInfo.ApprovalYear,
                .FirstFolio = SerieDocumentoInfo.FirstFolio,
                .LastFolio = SerieDocumentoInfo.LastFolio,
                .NextFolio = nextNumber,
                .Rfc = SerieDocumentoInfo.Rfc,
                .SerialKey = SerieDocumentoInfo.SerialKey,
                .Serie = SerieDocumentoInfo.Serie
            }
            ' The series-range check applies only to versions other than 3.3; with LastFolio 500,
            ' a NextFolio of 501 throws.
            If iFolio.NextFolio > iFolio.LastFolio And MOD_General.gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.v3_3 Then
                Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieDocumentoInfo.Serie))
            End If
            Dim recepcionPagosBAL As New CLS_RecepcionPagosBAL
            Dim cfdivComprobante As New CFDLib.Entities.Cfd33.Comprobante
            ' The operation and company are converted to a 3.3 comprobante, and the payment
            ' complement is added to that object afterwards.
            cfdivComprobante = recepcionPagosBAL.Convert2Comprobante33(OperacionInfo, companiaInfo)
            '..Actualizar folio
            cfdivComprobante.Folio = nextNumber
            ' The conversion may leave Complemento empty, so it is created before RecepcionPagos
            ' is assigned to it.
            If cfdivComprobante.Complemento Is Nothing Then
                cfdivComprobante.Complemento = New CFDLib.Entities.Cfd33.Complemento
            End If
            ' Any payment complement set by the conversion is replaced, so the Pagos list passed
            ' in is the only payment data sent.
            cfdivComprobante.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos
            cfdivComprobante.Complemento.RecepcionPagos.Version = "1.0"
            cfdivComprobante.Complemento.RecepcionPagos.Pagos = Pagos

            ' This inner block handles rollback of the connection; the outer block handles logging
            ' and wrapping.
            Try
                Dim LlavePrivada As String = certificadoInfo.ResultKeyFile
                ' Every call targets the same file name in the startup folder.
                Dim nombreArchivoCFD As String = String.Format("{0}\factura.xml", trailsLibrary)

                Dim cfdEntity As CFDLib.Entities.CfdEntity = Nothing
                ' Only version 3.3 has a case, so with any other configured version cfdEntity
                ' stays Nothing and the check that follows throws.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.v3_3
                        Dim cfd_33 As New CFDLib.CFD33()
                        cfdEntity = cfd_33.GeneraFacturaEx(iCert, iFolio, cfdivComprobante, LlavePrivada, nombreArchivoCFD, iConfig, MOD_General.gGeneralConfig.CFDIEnProduccion)
                End Select
                ' Stops before the addenda and record-building steps when the library returned
                ' nothing.
                If cfdEntity Is Nothing Then Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                ' Copies the date from the converted comprobante onto the library result.
                cfdEntity.Fecha = cfdivComprobante.Fecha

                ' The addenda applies when AddendaInfo is given, AddendaComplemento is not 1, and
                ' its type is FACTURA or equals the operation's type. OperacionInfo.BookId is set
                ' from the series before the addenda is requested.
                Try
                    'Generar Addenda
                    If AddendaInfo IsNot Nothing AndAlso
                       AddendaInfo.AddendaComplemento <> 1 AndAlso
                       (AddendaInfo.TipoComprobante = OperationType_EFACTURAK.FACTURA Or
                       AddendaInfo.TipoComprobante = OperacionInfo.TipoComprobante.Id) Then

                        'Actualizar el Libro de la operacion..
                        OperacionInfo.BookId = SerieDocumentoInfo.BookId

                        'Obtener Addendas
                        oOperacionBAL.GetAddendaToCfd(cfdEntity, OperacionInfo, AddendaInfo)

                    End If

                Catch ex As Exception
                    ' An addenda error keeps only its message, and the document is still returned
                    ' without it.
                    AddendaText = ex.Message
                    'SinMensaje
                End Try

                If cfdEntity IsNot Nothing Then

                    ' Certificate, seal, folio, original string and XML come from the library
                    ' result; the dates and the receptor and emisor data come from the comprobante
                    ' that was sent. Amounts, currency and reference numbers come from the
                    ' operation.
                    cfdi_ComprobanteInfo = New CLS_ComprobanteInfo(
                        ) With {.CertificateSerialNumber = cfdEntity.NoCertificado,
                                .CFDXML = cfdEntity.CFDXML.Trim,
                                .DigitalSeal = cfdEntity.Sello,
                                .FolioApprovalNumber = cfdEntity.ApprovalNumber,
                                .FolioApprovalYear = cfdEntity.ApprovalYear,
                                .FolioSeries = cfdEntity.Serie,
                                .FolioNumber = cfdEntity.Folio,
                                .OriginalString = cfdEntity.CadenaOriginal,
                                .Version = cfdEntity.Version,
                                .InvoiceDate = cfdivComprobante.Fecha,
                                .ReceptorRfc = cfdivComprobante.Receptor.Rfc,
                                .ReceptorName = cfdivComprobante.Receptor.Nombre,
                                .EmisorRFC = cfdivComprobante.Emisor.Rfc,
                                .EmisorName = cfdivComprobante.Emisor.Nombre,
                                .Email = OperacionInfo.Receptor.Email,
                                .SubTotal = OperacionInfo.Subtotal,
                                .Iva = OperacionInfo.TotalIva,
                                .Total = OperacionInfo.TotalImporte,
                                .IsCancelled = False,
                                .IsSent = False,
                                .OperationType = OperacionInfo.TipoComprobante.Id,
                                .OperationBookId = SerieDocumentoInfo.BookId,
                                .OperationId = OperacionInfo.Id,
                                .SerieId = SerieDocumentoInfo.Id,
                                .Impresiones = OperacionInfo.Impresiones,
                                .IsEspecial = OperacionInfo.IsEspecial,
                                .IsPaid = (String.Compare(OperacionInfo.CondicionesPago, "CONTADO", True) = 0),
                                .NumeroControl = OperacionInfo.NumeroControl,
                                .NumeroOrden = OperacionInfo.NumeroOrden,
                                .NumeroRemision = OperacionInfo.NumeroRemision,
                                .Moneda = OperacionInfo.Moneda,
                                .Paridad = OperacionInfo.Paridad}
                    ' Overrides the OperationType set from the operation's type above, so the
                    ' series type is the value returned.
                    cfdi_ComprobanteInfo.OperationType = SerieDocumentoInfo.OperationType

                    ' On success InvoiceControl is neither committed nor disposed at this point.
                    Return cfdi_ComprobanteInfo

                Else
                    Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                End If

            Catch ex As Exception
                ' Rollback is attempted only when a transaction object exists on the connection,
                ' and InvoiceControl is disposed only inside that same branch.
                If InvoiceControl IsNot Nothing Then
                    If InvoiceControl.Transaction IsNot Nothing Then
                        ' Errors during rollback or dispose are ignored so that they do not hide
                        ' the original exception.
                        Try
                            InvoiceControl.RollBackTransaction()
                            InvoiceControl.Dispose()
                        Catch exc As Exception
                        End Try
                    End If
                End If
                ' A bare Throw keeps the original exception and its stack for the outer handler.
                Throw
            End Try

        Catch ex As Exception
            ' Every failure, including those already rolled back by the inner handler, ends up
            ' here.
            Dim log As New CLS_Bitacora
            Try
                ' The log call is wrapped so that a logging failure does not replace the real
                ' error.
                log.PushBitacora(1, CLS_BitacoraInfo.eType.FISCAL, ex.Message)
            Catch exc As Exception
            End Try
            ' The new exception joins the original message and stack trace into one text and does
            ' not set InnerException, so callers get only that text.
            Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
        End Try

    End Function
#End Region


End Class
