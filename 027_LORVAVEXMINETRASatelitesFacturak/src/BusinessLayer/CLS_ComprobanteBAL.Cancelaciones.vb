' Cancels a CFDI through the configured stamping provider, records the outcome on the voucher, and
' keeps a tracking record of the cancellation. CancelaCFDI gathers the certificate, provider
' settings, operation, e-mails and voucher type, then locks the "I" and "E" series rows inside one
' transaction. It then calls the provider and passes the reply to
' SetComprobanteEstatusCancelacion, which maps it onto the voucher's cancellation fields. The
' resulting status picks the folio and series that RegistrarCancelacionPendiente stores.
' IsInvoiceReceived and GetOperationIdByPoliza are standalone lookups against the operation book
' and the CXC policy operations.
Imports CFDLib.Bussines
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL


        Dim emailLockSet As Boolean
        Dim serieLockSet As Boolean


#Region " Cancelaciones "

        ''' <summary>
        ''' Envía a cancelar un CFDI al proveedor de timbrado y devuelve el acuse
        ''' </summary>
        ''' <param name="ComprobanteInfo">Información del CFDI a cancelar.</param>
        ''' <param name="GeneralConfigInfo">Información de la configuración general.</param>
        ''' <returns>Acuse de acceptación de la cancelación del CFDI</returns>
        ''' <remarks>Si el comprobante no es de nómina, se registra la
        ''' cancelación para su seguimiento.</remarks>
        Public Function CancelaCFDI(ByRef ComprobanteInfo As CLS_ComprobanteInfo,
                                    ByVal GeneralConfigInfo As eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo,
                                    Optional EsNomina As Boolean = False) As String

            Dim CertificadoInfo As CLS_CertificadoInfo
            Dim ConfiguracionPacInfo As CLS_ConfiguracionPacInfo
            Dim serieBAL As CLS_SerieBAL
            Dim operacionInfo As CLS_OperacionInfo
            Dim operacionDAO As CLS_OperacionDAO
            Dim Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
            Dim SerieInfo As CLS_SerieInfo
            Dim CfdiInfo As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo
            Dim ImporteAReportar As Double
            Dim cfdiHandler As CFDLib.Bussines.FacturaHandler
            Dim FoliosControlInfo As CLS_FoliosControlInfo
            Dim FolioNumber As Long
            Dim ResultadoCancelacion As String = String.Empty
            Dim isOK As Boolean

            Try
                ' A caller may pass Nothing for the configuration; it is then loaded here, and if
                ' it still cannot be read the whole cancellation stops before anything is locked.
                If GeneralConfigInfo Is Nothing Then
                    GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                End If
                If GeneralConfigInfo Is Nothing Then
                    Throw New Exception("No se ha podido leer la configuración general.")
                End If

                Dim DefaultCompaniaBAL As New CLS_CompaniaBAL
                Dim CompaniaInfo = DefaultCompaniaBAL.GetCompaniaInfo()

                'Recuperación de la información necesaria para la cancelación
                If True Then
                    Dim CertificadoBAL As New CLS_CertificadoBAL
                    CertificadoInfo = CertificadoBAL.GetCertificadoActivo(Now)
                End If

                If True Then
                    Dim ConfiguracionPacBAL As New CLS_ConfiguracionPacBAL
                    ConfiguracionPacInfo = ConfiguracionPacBAL.GetConfiguracionPAC()
                End If

                serieBAL = New CLS_SerieBAL
                operacionDAO = New CLS_OperacionDAO
                operacionInfo = Nothing

                ' Payroll vouchers skip the operation lookup, so operacionInfo stays Nothing. The
                ' receptor e-mail then falls back to the emisor's, and no pending-cancellation
                ' record is written further down.
                If EsNomina = False Then
                    'Obtención de la información de la operación del comprobante
                    operacionInfo = operacionDAO.GetOperacionByComprobante(
                                                    serieBAL.GetSerie(ComprobanteInfo.SerieId),
                                                    ComprobanteInfo.OperationBookId,
                                                    ComprobanteInfo.OperationId
                                                )
                End If

                'Recuperar el correo electrónico del emisor.
                Dim strEmisorEmail As String = String.Empty
                Dim configInfo As Estuder.EntityObjects.CLS_EstuderConfigurationInfo =
                    New Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig
                If configInfo IsNot Nothing Then
                    strEmisorEmail = configInfo.SmtpLogin
                End If
                ' When the client configuration has no SMTP login, a fixed global sender address
                ' is used. As a result, strEmisorEmail is never blank when it reaches the provider
                ' or the tracking record.
                If String.IsNullOrWhiteSpace(strEmisorEmail) Then
                    'Si no se pudo recuperar el remitente, se usa la cuenta global
                    strEmisorEmail = "noResponder@avisos-cfdi.example"
                End If

                'Obtener el email del receptor
                Dim strClientEmail As String = String.Empty
                If operacionInfo IsNot Nothing Then
                    strClientEmail = operacionInfo.Receptor.Email
                End If
                ' The receptor address falls back to the emisor address, so both e-mail arguments
                ' passed to Comercio Digital are always non-blank.
                If String.IsNullOrWhiteSpace(strClientEmail) Then
                    strClientEmail = strEmisorEmail
                End If

                'Obtención del tipo de comprobante (Factura, Retención, Nota de Credito, etc.)
                Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim tipoComprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)
                ' Only the first character of the TipoCfd enum name is kept, upper-cased. For
                ' example, a name starting with "e" yields "E". This one-letter code goes to the
                ' provider and into the tracking record.
                Dim strTipoComprobante As String = tipoComprobanteInfo.TipoCfd.ToString().Substring(0, 1).ToUpper()

                'Establece el bloqueo de las series de comprobantes, para evitar que los
                'demás servicios consuman el folio e inserten información del comprobante
                'con ese folio
                Transaction = New PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(Me.ConnectionString)
                ' Both series "I" and "E" are locked through an update inside the same transaction
                ' before any folio is read. That way GetSerieFolio below reads rows that other
                ' services cannot consume until commit. A missing or inactive series aborts with a
                ' rollback.
                SerieInfo = serieBAL.GetSeriesBySerieWithTransact("I", Transaction)
                If SerieInfo Is Nothing Then
                    Throw New Exception(String.Format("La serie {0} no existe, o no se tiene activada", "I"))
                End If
                LockBookByUpdate(CLS_SerieDAO.BookName, SerieInfo.Id, Transaction)
                SerieInfo = serieBAL.GetSeriesBySerieWithTransact("E", Transaction)
                If SerieInfo Is Nothing Then
                    Throw New Exception(String.Format("La serie {0} no existe, o no se tiene activada", "E"))
                End If
                LockBookByUpdate(CLS_SerieDAO.BookName, SerieInfo.Id, Transaction)

                'Obtener el folio de C.F.D.I.
                Dim foliosControlBAL = New CLS_FoliosControlBAL() With {
                    .ConnectionString = Me.ConnectionString
                }
                ' The folio package is checked only for CFDI 4.0. For example, 101 consumed of 100
                ' purchased throws. 100 of 100 still passes, because the comparison is strictly
                ' greater than.
                If GeneralConfigInfo.CFDVersion = eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI_4_0 Then
                    FoliosControlInfo = foliosControlBAL.GetFoliosControl(Transaction)
                    If FoliosControlInfo Is Nothing OrElse FoliosControlInfo.FolioConsumidos > FoliosControlInfo.FoliosComprados Then
                        Throw New Exception("Ya no existen folios disponibles en el paquete de folios para timbrar.")
                    End If
                End If

                'Inicialización de la conexión WebService
                cfdiHandler = New CFDLib.Bussines.FacturaHandler
                CfdiInfo = Nothing

                'Ejecución del proceso de cancelación del CFD
                ImporteAReportar = Convert.ToDouble(ComprobanteInfo.Total) 'Cast al tipo del argumento en el WS.
                ' The amount sent to the provider is converted only for non-MXN currencies; the
                ' currency comparison ignores case. For example, Total 1000 with Paridad 20
                ' reports 50. A Paridad of 0 leaves the raw total to avoid dividing by zero.
                If String.Compare(ComprobanteInfo.Moneda, "MXN", True) <> 0 Then
                    If ComprobanteInfo.Paridad <> 0 Then
                        ImporteAReportar = Convert.ToDouble(ComprobanteInfo.Total / ComprobanteInfo.Paridad)
                    End If
                End If
                ' The provider decides which handler method is called and whose credentials are
                ' used. Edicom takes the user and password from the general configuration, while
                ' the other providers take them from the PAC configuration. A provider not listed
                ' here leaves CfdiInfo as Nothing.
                Select Case GeneralConfigInfo.PSECFDI
                    Case eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EdicomFac,
                         eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.EdicomInvoiceV4
                        CfdiInfo = cfdiHandler.EdicomCancelaCFDI(GeneralConfigInfo.CFDIEnProduccion, GeneralConfigInfo.UserName, GeneralConfigInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, ComprobanteInfo.UUID, ImporteAReportar, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword)
                    Case eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.InvoiceOneV4_ComercioDigital
                        If GeneralConfigInfo.CFDVersion = eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI_4_0 Then
                            ' Retention vouchers are sent as "RET1". Any other voucher sends
                            ' "CFDI" followed by its version, so version 4.0 gives "CFDI4.0". The
                            ' key and certificate travel as Base64 text.
                            Dim VersCFDI = If(tipoComprobanteInfo.IsRetencion, "RET1", String.Format("CFDI{0}", ComprobanteInfo.Version))
                            CfdiInfo = cfdiHandler.ComercioDigitalCancelaCFDI33(
                                GeneralConfigInfo.CFDIEnProduccion, ConfiguracionPacInfo.Usuario, ConfiguracionPacInfo.Password, VersCFDI, ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID,
                                CertificadoInfo.Password, Convert.ToBase64String(CertificadoInfo.KeyFileBytes), Convert.ToBase64String(CertificadoInfo.CetificateFileBytes),
                                strEmisorEmail, strClientEmail, ComprobanteInfo.ReceptorRfc, ImporteAReportar, strTipoComprobante
                            )
                        Else
                            ' Outside CFDI 4.0, Comercio Digital falls back to the same InvoiceOne
                            ' call used by the providers in the next case.
                            CfdiInfo = cfdiHandler.InvoiceOneCancelaCFDI(GeneralConfigInfo.CFDIEnProduccion, ConfiguracionPacInfo.Usuario, ConfiguracionPacInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, ImporteAReportar, ComprobanteInfo.UUID, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword)
                        End If
                    Case eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Solución_Factible,
                         eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FinkOK,
                         eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.TecnoCFD,
                         eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Facture
                        CfdiInfo = cfdiHandler.InvoiceOneCancelaCFDI(GeneralConfigInfo.CFDIEnProduccion, ConfiguracionPacInfo.Usuario, ConfiguracionPacInfo.Password, ComprobanteInfo.EmisorRFC, ComprobanteInfo.ReceptorRfc, ImporteAReportar, ComprobanteInfo.UUID, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword)
                End Select

                ' isOK starts True, so a provider that returned nothing does not by itself fail
                ' the call. In that case the voucher's status is simply left as it was.
                isOK = True
                If CfdiInfo IsNot Nothing Then
                    'Actualización del estatus de la cancelación
                    'y del comprobante:
                    ' --- EstatusCancelacion: Pendiente de valor por asignar
                    ' --- isCancelledSAT: Se activa al asignar EstatusCancelacion = cancelado.
                    ' --- CancelledOnSAT: Se activa al asignar EstatusCancelacion = cancelado
                    isOK = SetComprobanteEstatusCancelacion(ComprobanteInfo, CfdiInfo, GeneralConfigInfo.PSECFDI)

                    ' The acknowledgement is replaced only by a non-blank XML, so a previously
                    ' stored acuse survives an empty reply.
                    If String.IsNullOrWhiteSpace(CfdiInfo.AcuseXml) = False Then
                        ComprobanteInfo.AcuseCancelado = CfdiInfo.AcuseXml
                    End If
                End If

                ' A cancelled voucher reuses its stored FolioCancelacion when that folio is
                ' positive; otherwise it takes the next folio of series "I". Any other status
                ' takes the next folio of series "E". For example, FolioCancelacion 0 with
                ' NextFolio 57 stores 57 back on the voucher.
                If CLS_CancelacionCFDI.IsCancelled((ComprobanteInfo.EstatusCancelacion)) Then
                    'Si se encuentra cancelado se libera de nuevo el folio
                    SerieInfo = serieBAL.GetSerieFolio("I", ComprobanteInfo.FolioCancelacion, Transaction, False)
                    FolioNumber = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, SerieInfo.NextFolio)
                    ComprobanteInfo.FolioCancelacion = FolioNumber
                    ' The PAC name in the reply is parsed into the cancelling provider. If parsing
                    ' fails, Enum.TryParse leaves PSECFDICAN at its default value.
                    If CfdiInfo IsNot Nothing Then [Enum].TryParse(Of eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI)(CfdiInfo.PAC, ComprobanteInfo.PSECFDICAN)
                Else
                    'De lo contrario se toma el nuevo folio
                    SerieInfo = serieBAL.GetSerieFolio("E", 0, Transaction, False)
                    FolioNumber = SerieInfo.NextFolio
                End If

                'Registro del estatus de la cancelación para su seguimiento
                If EsNomina = False Then
                    ' The SerieInfo and FolioNumber chosen above feed the tracking detail. The
                    ' tracking record is saved through its own BAL, which receives no transaction
                    ' argument.
                    RegistrarCancelacionPendiente(ComprobanteInfo, strEmisorEmail, strClientEmail, strTipoComprobante, operacionInfo, CfdiInfo, SerieInfo, FolioNumber)
                End If

                ' The commit happens before isOK is checked. A result that
                ' SetComprobanteEstatusCancelacion marked as not OK is therefore still committed,
                ' and the catch finds Transaction as Nothing and skips the rollback.
                Transaction.CommitTransaction()
                ' Transaction is disposed here and then set to Nothing, so the Finally block does
                ' not dispose it a second time.
                Transaction.Dispose()
                Transaction = Nothing

                ' isOK is False only for the expired-term code, or when the reply says acceptance
                ' is required. The caller then gets an exception naming the voucher's series and
                ' folio.
                If isOK = False Then
                    Throw New Exception(String.Format("No se pudo cancelar la Factura con Folio No. {0} {1}" _
                                                      , ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
                End If

                'Devolución del documento final
                ResultadoCancelacion = ComprobanteInfo.AcuseCancelado
            Catch ex As Exception
                ' Any failure before the commit rolls back the series locks and folio reads. The
                ' error is rethrown as a plain Exception with the original message prefixed.
                If Transaction IsNot Nothing Then
                    Transaction.RollBackTransaction()
                End If
                Throw New Exception(String.Format("Error al enviar la cancelación {0}", ex.Message))
            Finally
                If Transaction IsNot Nothing Then Transaction.Dispose()
            End Try

            Return ResultadoCancelacion
        End Function

        ''' <summary>
        ''' Creates or updates the tracking record of one cancellation attempt, keyed by UUID. Each
        ''' call appends one detail carrying the requesting user, the folio and the provider, so
        ''' repeated attempts build up a history on the same record.
        ''' </summary>
        Public Sub RegistrarCancelacionPendiente(
                        ComprobanteInfo As CLS_ComprobanteInfo,
                        EmailEmisor As String, EmailReceptor As String, TipoComprobante As String,
                        OperacionInfo As CLS_OperacionInfo,
                        CfdiInfo As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo,
                        SerieInfo As CLS_SerieInfo, Folio As Long)

            Try
                Dim cancelacionBAL As New CLS_FacturasCancelacion_BAL
                ' The amount is recomputed with the same currency rule as CancelaCFDI, so the
                ' stored Total matches the amount reported to the provider.
                Dim importe As Double = Convert.ToDouble(ComprobanteInfo.Total)
                If String.Compare(ComprobanteInfo.Moneda, "MXN", True) <> 0 Then
                    If ComprobanteInfo.Paridad <> 0 Then
                        importe = Convert.ToDouble(ComprobanteInfo.Total / ComprobanteInfo.Paridad)
                    End If
                End If
                ' An existing record for the same UUID is reused, and its header fields are
                ' overwritten with the current values below.
                Dim cancelacionInfo As CLS_FacturasCancelacion_Info = cancelacionBAL.GetCancelacionInfo(ComprobanteInfo.UUID)
                If cancelacionInfo Is Nothing Then
                    cancelacionInfo = New CLS_FacturasCancelacion_Info
                End If
                With cancelacionInfo
                    ' A voucher still in process is recorded as awaiting the client's answer.
                    ' Every other status, including rejected or cancelled, is recorded as a plain
                    ' cancellation.
                    If ComprobanteInfo IsNot Nothing AndAlso ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso Then
                        .Tipo = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente
                    Else
                        .Tipo = CLS_FacturasCancelacion_Info.eTipoCancelacion.Cancelacion
                    End If
                    .RFCEmisor = ComprobanteInfo.EmisorRFC
                    .RFCReceptor = ComprobanteInfo.ReceptorRfc
                    .EmailEmisor = EmailEmisor
                    .EmailReceptor = EmailReceptor

                    .UUID = ComprobanteInfo.UUID
                    .FolioNumber = ComprobanteInfo.FolioNumber
                    .FolioSerie = ComprobanteInfo.FolioSeries
                    .Total = importe

                    .TipoComprobante = TipoComprobante
                    .FechaEmision = ComprobanteInfo.InvoiceDate
                    .FechaSolicitud = Now

                    .EstatusCancelacion = ComprobanteInfo.EstatusCancelacion

                    .ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                    .ComprobanteId = ComprobanteInfo.Id
                    ' Operation identifiers are set only when an operation was found. Otherwise, a
                    ' reused record keeps whatever it held before.
                    If OperacionInfo IsNot Nothing Then
                        .OperacionBookId = OperacionInfo.BookId
                        .OperacionId = OperacionInfo.Id
                    End If
                End With

                Dim DetailsInfo As New CLS_FacturasCancelacion_Info.DetailsInfo

                With DetailsInfo
                    ' The detail timestamp copies the FechaSolicitud set just above, so header and
                    ' detail share the same Now value.
                    .FechaConsulta_ = cancelacionInfo.FechaSolicitud
                    .Usuario_ = PROCNASA.GLOBAL.gUsuario.Login
                    .UUID_ = cancelacionInfo.UUID
                    ' The series comes from the SerieInfo that CancelaCFDI chose: "I" for a
                    ' cancelled voucher and "E" otherwise.
                    .FolioSerie_ = SerieInfo.Serie
                    .FolioNumber_ = Folio
                    If CfdiInfo IsNot Nothing Then [Enum].TryParse(Of eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI)(CfdiInfo.PAC, .PSECFDI_)
                End With
                ' A new record may have no Details list yet, so one is created before the detail
                ' is appended.
                If cancelacionInfo.Details Is Nothing Then
                    cancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                End If
                cancelacionInfo.Details.Add(DetailsInfo)

                cancelacionBAL.Save(cancelacionInfo)

            Catch ex As Exception
                ' Any failure while building or saving the record is rethrown with a prefix.
                ' Inside CancelaCFDI, this then triggers the transaction rollback.
                Throw New Exception(String.Format("No se pudo registrar la cancelación pendiente. {0}", ex.Message))
            End Try
        End Sub


        ''' <summary>
        ''' Verifica si la factura fué recibida, es decir,
        ''' si la operación está en la "Libre de movimientos".
        ''' </summary>
        ''' <param name="OperationBookId">Identificador de la libre de movimientos.</param>
        ''' <returns>True si la factura ya no puede cancelarse
        ''' porque fué recibida.</returns>
        ''' <remarks>Asume que la configuración del catálogo 
        ''' es correcta.</remarks>
        Public Function IsInvoiceReceived(OperationBookId As Integer) As Boolean
            ' The invoice counts as received only when the operation's book name is exactly
            ' "OrdenesPago"; any other book name returns False.
            Try
                Dim bookBAL As New eBook.BusinessLayer.CLS_Book With {
                    .ConnectionString = Me.ConnectionString
                }
                Dim bookName As String = bookBAL.GetBookName(OperationBookId)

                Return bookName = "OrdenesPago"
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo determinar si la operación fué recibida. {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The operation is searched by UUID when one is given, and by folio number otherwise. If
        ''' no operation is found, the function ends without a Return, so Visual Basic yields 0 for
        ''' the Integer result.
        ''' </summary>
        Public Function GetOperationIdByPoliza(FolioNumber As String, UUID As String, m_serieInfo As CLS_SerieInfo, m_operacionDAO As CLS_OperacionDAO) As Integer
            Dim operacionInfo As CLS_OperacionInfo

            Try

                If String.IsNullOrWhiteSpace(UUID) Then

                    operacionInfo = m_operacionDAO.GetOperacionPolizaCXCByFolioNumber(m_serieInfo, FolioNumber)

                Else
                    operacionInfo = m_operacionDAO.GetOperacionPolizaCXCByUUID(m_serieInfo, UUID)
                End If

                If operacionInfo IsNot Nothing Then
                    Return operacionInfo.Id
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo obtener la operación de la libre de Movimientos. {0}", ex.Message))
            End Try


        End Function
        ''' <summary>
        ''' Activa el campo EstatusCancelacion.
        ''' Cambia el estatus Cancelado del comprobante.
        ''' </summary>
        ''' <param name="ComprobanteInfo">Información del comprobante.</param>
        ''' <param name="CfdiInfo">Resultado del WS.</param>
        ''' <param name="PSECFDI">Proveedor de servicios timbrado.</param>
        Public Function SetComprobanteEstatusCancelacion(
              ComprobanteInfo As CLS_ComprobanteInfo,
              CfdiInfo As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo,
              PSECFDI As eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI
            ) As Boolean


            ' pResult stays True unless the reply signals an expired term (Comercio Digital) or
            ' that acceptance is required (other providers). Every other reply, recognised or not,
            ' only changes the voucher's fields.
            Dim pResult As Boolean = True
            Dim vlValue As Integer
            Select Case PSECFDI
                Case eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.InvoiceOneV4_ComercioDigital
                    ' Comercio Digital reports its status as a numeric code in ExtraValue, which
                    ' CInt must be able to convert. A code not listed below leaves the voucher
                    ' unchanged and returns True.
                    vlValue = CInt(CfdiInfo.ExtraValue)
                    Select Case vlValue
                        Case 0              'Cancelado sin aceptación
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                            ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                            ComprobanteInfo.isCancelledSAT = True
                        Case 901            'En proceso
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                            ComprobanteInfo.isCancelledSAT = False
                        Case 902            'Solicitud rechazada
                            ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                            ComprobanteInfo.isCancelledSAT = False
                        ' Code 903 clears isCancelledSAT and fails the call but does not touch
                        ' EstatusCancelacion, so the voucher keeps its previous status.
                        Case 903            'Plazo vencido
                            ComprobanteInfo.isCancelledSAT = False
                            pResult = False

                    End Select

                Case Else

                    ' The text is trimmed, upper-cased, and has its spaces turned into underscores
                    ' before special characters are removed. For example, " con aceptacion "
                    ' becomes "CON_ACEPTACION". A voucher that needs the receiver's acceptance
                    ' returns False and its status is not changed.
                    If Not String.IsNullOrEmpty(CfdiInfo.EsCancelable) AndAlso PROCNASA.Funciones.RemoveSpecialCharacters(CfdiInfo.EsCancelable.Trim().Replace(" "c, "_"c).ToUpper()) = "CON_ACEPTACION" Then
                        ComprobanteInfo.isCancelledSAT = False
                        pResult = False
                    ElseIf Not String.IsNullOrEmpty(CfdiInfo.EstatusCancelacion) Then
                        ' The same normalisation is applied to the detailed status. An
                        ' unrecognised value leaves the voucher untouched, and the plain Estatus
                        ' fallback below is not consulted because this branch was taken.
                        Select Case PROCNASA.Funciones.RemoveSpecialCharacters(CfdiInfo.EstatusCancelacion.Trim().Replace(" "c, "_"c).ToUpper())
                            Case "CANCELADO"                'Si el estatus es cancelado
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                                ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                                ComprobanteInfo.isCancelledSAT = True
                            Case "CANCELADO_SIN_ACEPTACION"
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                                ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                                ComprobanteInfo.isCancelledSAT = True
                            Case "CANCELADO_CON_ACEPTACION"
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                                ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                                ComprobanteInfo.isCancelledSAT = True
                            ' An expired term is treated here as a completed cancellation and sets
                            ' the SAT date and flag, unlike the Comercio Digital code 903.
                            Case "PLAZO_VENCIDO"
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                                ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                                ComprobanteInfo.isCancelledSAT = True
                            Case "EN_PROCESO"                'Si el estatus es en proceso
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                                ComprobanteInfo.isCancelledSAT = False
                            Case "SOLICITUD_RECHAZADA"
                                ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                                ComprobanteInfo.isCancelledSAT = False
                        End Select
                    ElseIf CfdiInfo.Estatus.ToUpper().Trim() = "CANCELADO" Then 'Si el estatus es cancelado
                        ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                        ComprobanteInfo.CancelledOnSAT = CfdiInfo.Fecha
                        ComprobanteInfo.isCancelledSAT = True
                    ElseIf CfdiInfo.Estatus.ToUpper().Trim() = "VIGENTE" Then 'Si el estatus es vigente
                        ComprobanteInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
                        ComprobanteInfo.CancelledOnSAT = Nothing
                        ComprobanteInfo.isCancelledSAT = False
                    End If
            End Select

            Return pResult
        End Function


#End Region


    End Class

End Namespace
