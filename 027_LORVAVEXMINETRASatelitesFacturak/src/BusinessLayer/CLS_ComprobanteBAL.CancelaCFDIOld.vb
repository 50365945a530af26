' Cancels a stamped CFDI through the certification provider chosen in the general configuration,
' records the cancellation locally and in a remote project database, marks vouchers as paid, and
' wraps voucher queries and updates. CancelaCFDIRetry_OLD loads the configuration, checks the CFDI
' version, resolves the book and series, and gets the provider response from CancelaCFDI_OLD. Only
' a non-empty response lets it update the operation, the invoice control record, the remote
' project record and finally the voucher. CancelaCFDI_OLD gathers company, active certificate and
' provider settings and hands the UUID to FacturaHandler. The wrapper methods share the
' m_ComprobanteDAO field, which PagaComprobante and the pending and emitted table getters replace
' with a new instance before use.
Imports System.Data.SqlClient
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.DataTypes
Imports LORVAVEX.EVRERA.Collections
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CFDI.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer.Facturak

Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

#Region " - Protected Members - "

    Dim m_IsXmlValid As Boolean

#End Region

#Region " - Public Methods - "

    ''' <summary>
    ''' Returns the text the provider handler leaves behind for the voucher's UUID. An empty string
    ''' means nothing happened, and CancelaCFDIRetry_OLD then records nothing. When no configuration
    ''' is passed, it loads one and refuses to continue unless that configuration is in production
    ''' mode. A configuration passed in by the caller skips that production check.
    ''' </summary>
    Public Function CancelaCFDI_OLD(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal GeneralConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo) As String

        Dim result As String = String.Empty

        If GeneralConfigInfo Is Nothing Then
            ' The production check sits inside this branch, so it applies only when the method
            ' loads the configuration itself.
            GeneralConfigInfo = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
            If GeneralConfigInfo IsNot Nothing Then
                If Not GeneralConfigInfo.CFDIEnProduccion Then
                    Throw New Exception("La configuración del PAC [FACTURAK] no está en modo Producción.")
                End If
            End If
        End If

        Dim CompaniaInfo As CLS_CompaniaInfo
        CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()

        Dim CertificadoBAL = New CLS_CertificadoBAL()
        ' The certificate is the one active at the current moment, not at the voucher's issue
        ' date. Its PFX file and password, or its key and certificate bytes, sign the cancellation
        ' request.
        Dim CertificadoInfo As CLS_CertificadoInfo = CertificadoBAL.GetCertificadoActivo(Now)

        Dim ConfiguracionPacBAL = New CLS_ConfiguracionPacBAL()
        Dim ConfiguracionPac As CLS_ConfiguracionPacInfo = ConfiguracionPacBAL.GetConfiguracionPAC()

        Dim oSerieBAL As New CLS_SerieBAL()
        Dim oOperacionDAO As New CLS_OperacionDAO
        Dim oOperacionInfo As New CLS_OperacionInfo()

        ' Each case builds its own FacturaHandler. A PSECFDI value with no case, or with an empty
        ' case, leaves result empty.
        Select Case GeneralConfigInfo.PSECFDI

            Case CLS_GeneralConfigInfo.ePSECFDI.ECODEX
                Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()
                ' The handler takes a list of UUIDs, but only this voucher's UUID is ever placed
                ' in it, so each call cancels one document.
                Dim Arr_strUUIDList2CancelStr As String() = New String() {ComprobanteInfo.UUID}
                Dim Edicom_ErrorMessagesStr As String = String.Empty

                ' This case authenticates with GeneralConfigInfo credentials and the company RFC.
                ' Most other cases use ConfiguracionPac credentials and the voucher's EmisorRFC.
                FacturaHandler.EdicomCancelaCFDI(GeneralConfigInfo.UserName, GeneralConfigInfo.Password, CompaniaInfo.Rfc, _
                                                     Arr_strUUIDList2CancelStr, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Edicom_ErrorMessagesStr)

                ' Whatever message text the handler leaves in Edicom_ErrorMessagesStr becomes the
                ' result. The caller treats any non-empty text as a completed cancellation and
                ' stores it as the acknowledgement.
                result = Edicom_ErrorMessagesStr

            Case CLS_GeneralConfigInfo.ePSECFDI.INVOICEONE

                Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()
                Dim strUUID As String = ComprobanteInfo.UUID
                ' IIf evaluates both arguments, so Decodifica_ runs on IdIntegrador even outside
                ' production. In that case the value chosen is "Sandbox".
                Dim IdIntegrador As String = IIf(GeneralConfigInfo.CFDIEnProduccion, Decodifica_(GeneralConfigInfo.IdIntegrador), "Sandbox")
                Dim Arr_strUUIDList2CancelStr As String() = New String() {ComprobanteInfo.UUID}
                Dim Edicom_ErrorMessagesStr As String = String.Empty

                FacturaHandler.InvoiceOneCancelaCFDI(ConfiguracionPac.Usuario, ConfiguracionPac.Password, ComprobanteInfo.EmisorRFC, Arr_strUUIDList2CancelStr, _
                                                     CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Edicom_ErrorMessagesStr)

                result = Edicom_ErrorMessagesStr

            Case CLS_GeneralConfigInfo.ePSECFDI.COMERCIODIGITAL

                Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()
                Dim strUUID As String = ComprobanteInfo.UUID


                Dim Arr_strUUIDList2CancelStr As String() = New String() {ComprobanteInfo.UUID}
                Dim Edicom_ErrorMessagesStr As String = String.Empty


                ' Only the payments CFDI version takes the route that needs a document type and a
                ' notification email. Every other version falls back to the same list-based
                ' handler call as the other cases.
                If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.VPagosCFDI Then
                    Dim VersionComprobanteStr As String = String.Empty
                    Dim TipoComprobanteInt As Integer = 0
                    Dim EmailStr As String = String.Empty
                    ' The numeric type from GetCFDTypeByOperType is compared with 4 below to
                    ' choose the document kind sent to the provider.
                    TipoComprobanteInt = GetCFDTypeByOperType(ComprobanteInfo.OperationType)
                    ' The email comes first from the receiver of the operation linked to this
                    ' voucher. If no operation is found, it comes from the SMTP login in the
                    ' client configuration.
                    oOperacionInfo = oOperacionDAO.GetOperacionByComprobante(oSerieBAL.GetSerie(ComprobanteInfo.SerieId), ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                    If oOperacionInfo IsNot Nothing Then
                        EmailStr = oOperacionInfo.Receptor.Email
                    Else
                        Dim OEstuderConfig1Info As New LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo()
                        OEstuderConfig1Info = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()
                        If OEstuderConfig1Info IsNot Nothing Then
                            ' asignamos el correo desde la configuración de Estuder
                            EmailStr = OEstuderConfig1Info.SmtpLogin
                        End If
                    End If

                    ' The version string and type pick the document kind. For example, "3.3" with
                    ' type 4 gives "egresospagos", "3.3" with any other type gives "facturas", and
                    ' "3.2" with any other type gives "facturaspagos". Any other version leaves
                    ' VersionComprobanteStr empty.
                    Select Case ComprobanteInfo.Version
                        Case "3.2"
                            If TipoComprobanteInt = 4 Then
                                VersionComprobanteStr = "egresospagos"
                            Else
                                VersionComprobanteStr = "facturaspagos"
                            End If
                        Case "3.3"
                            If TipoComprobanteInt = 4 Then
                                VersionComprobanteStr = "egresospagos"
                            Else
                                VersionComprobanteStr = "facturas"
                            End If
                    End Select

                    ' If neither the operation nor the client configuration supplied an address, a
                    ' fixed fallback address is used. The provider therefore always receives a
                    ' non-empty sender email.
                    If String.IsNullOrEmpty(EmailStr) Then
                        EmailStr = "contacto@facturacion.example"
                    End If


                    ' This call sends the single UUID string rather than the list. It uses the
                    ' certificate's Password and base64-encoded key and certificate bytes instead
                    ' of the PFX file. The voucher's own Email goes in alongside the resolved
                    ' EmailStr.
                    FacturaHandler.ComercioDigitalCancelaCFDI33(GeneralConfigInfo.CFDIEnProduccion, VersionComprobanteStr, ComprobanteInfo.EmisorRFC, strUUID, CertificadoInfo.Password, Convert.ToBase64String(CertificadoInfo.KeyFileBytes), Convert.ToBase64String(CertificadoInfo.CetificateFileBytes), ComprobanteInfo.Email, EmailStr, Edicom_ErrorMessagesStr)
                Else
                    FacturaHandler.InvoiceOneCancelaCFDI(ConfiguracionPac.Usuario, ConfiguracionPac.Password, ComprobanteInfo.EmisorRFC, Arr_strUUIDList2CancelStr, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Edicom_ErrorMessagesStr)
                End If

                result = Edicom_ErrorMessagesStr

            Case CLS_GeneralConfigInfo.ePSECFDI.DOKUKI

                Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()
                Dim Arr_strUUIDList2CancelStr As String() = New String() {ComprobanteInfo.UUID}
                Dim Edicom_ErrorMessagesStr As String = String.Empty

                ' Unlike the other cases, result here is the handler's return value, not the
                ' message string passed in.
                result = _
                    FacturaHandler.EdicomCancelaCFDI(GeneralConfigInfo.UserName, GeneralConfigInfo.Password, CompaniaInfo.Rfc, _
                                                         Arr_strUUIDList2CancelStr, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Edicom_ErrorMessagesStr)

            Case CLS_GeneralConfigInfo.ePSECFDI.PROFACT

                Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()
                Dim Arr_strUUIDList2CancelStr As String() = New String() {ComprobanteInfo.UUID}
                Dim Edicom_ErrorMessagesStr As String = String.Empty

                FacturaHandler.InvoiceOneCancelaCFDI(ConfiguracionPac.Usuario, ConfiguracionPac.Password, ComprobanteInfo.EmisorRFC, Arr_strUUIDList2CancelStr, _
                                                     CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Edicom_ErrorMessagesStr)

                result = Edicom_ErrorMessagesStr

            Case CLS_GeneralConfigInfo.ePSECFDI.MINETRA

            Case CLS_GeneralConfigInfo.ePSECFDI.STORMSOFT

                Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()
                Dim Arr_strUUIDList2CancelStr As String() = New String() {ComprobanteInfo.UUID}
                Dim Edicom_ErrorMessagesStr As String = String.Empty

                FacturaHandler.InvoiceOneCancelaCFDI(ConfiguracionPac.Usuario, ConfiguracionPac.Password, ComprobanteInfo.EmisorRFC, Arr_strUUIDList2CancelStr, _
                                                     CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Edicom_ErrorMessagesStr)

                result = Edicom_ErrorMessagesStr

            Case CLS_GeneralConfigInfo.ePSECFDI.FINKOK

                Dim FacturaHandler As CFDLib.Bussines.FacturaHandler = New CFDLib.Bussines.FacturaHandler()
                Dim Arr_strUUIDList2CancelStr As String() = New String() {ComprobanteInfo.UUID}
                Dim Edicom_ErrorMessagesStr As String = String.Empty

                FacturaHandler.InvoiceOneCancelaCFDI(ConfiguracionPac.Usuario, ConfiguracionPac.Password, ComprobanteInfo.EmisorRFC, _
                                                     Arr_strUUIDList2CancelStr, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword, Edicom_ErrorMessagesStr)

                result = Edicom_ErrorMessagesStr

        End Select

        ' A thrown provider or lookup exception propagates unchanged. CancelaCFDIRetry_OLD wraps
        ' it in its own message.
        Return result
    End Function

    ''' <summary>
    ''' Returns 0 for a payment that has no UUID, -1 when the provider returned nothing, and 1 once
    ''' the cancellation is recorded. Any failure inside the Try is rethrown as a new exception that
    ''' carries only the original message.
    ''' </summary>
    Public Function CancelaCFDIRetry_OLD(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Optional ByVal EsPago As Boolean = False) As Integer

        Dim GeneralConfigInfo As CLS_GeneralConfigInfo = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()

        ' This check runs before the Try, so an invalid version surfaces with its own message
        ' rather than wrapped in the cancellation error text.
        If Not (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.V32 _
                        OrElse GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.V33 _
                        OrElse GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.VPagosCFDI) Then
            Throw New Exception("¡La versión del CFDI es inválida!")
        End If

        Try

            ' A payment complement without a UUID was never stamped, so it returns 0 before any
            ' provider call or database update.
            If EsPago Then
                If String.IsNullOrEmpty(ComprobanteInfo.UUID) Then
                    Return 0
                End If
            End If

            Dim OperacionInfo As New CLS_OperacionInfo
            Dim OperacionDAO As New CLS_OperacionDAO
            Dim SerieInfo As New CLS_SerieInfo
            Dim SerieBAL As New CLS_SerieBAL

            Dim cNombreLibro As String = (New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book()).GetBookName(ComprobanteInfo.OperationBookId)

            ' Vouchers in the receipts book are looked up under a placeholder series instead of
            ' their folio series.
            If cNombreLibro = "RECIBOSE" Then
                ' se le asigna un valor de serie ficticio para recibos
                SerieInfo = SerieBAL.GetSeriesBySerie("Recibo")
            Else
                SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
            End If

            Dim Result As String
            ' Receipts skip the provider entirely. The non-empty "Recibo" text lets them pass the
            ' empty check below and be recorded as cancelled, with "Recibo" stored as their
            ' acknowledgement.
            If cNombreLibro = "RECIBOSE" Then
                Result = "Recibo"
            Else
                Result = CancelaCFDI_OLD(ComprobanteInfo, GeneralConfigInfo)
            End If


            ' An empty result means nothing was cancelled, and nothing is recorded locally.
            ' CancelaCFDI_OLD returns empty for the MINETRA provider and for any provider that
            ' has no case.
            If String.IsNullOrEmpty(Result) Then
                Return -1
            End If

            Dim returnValue = 1

            If returnValue > 0 Then
                ' CanceloDocumento is set before any local record changes, so it stays True even
                ' if a later update throws.
                Me.CanceloDocumento = True
                ' hay que agregar el uuid para cancelar el documento
                If EsPago Then

                    ' hay que buscar esa poliza si que fue un complemento de pago
                    ' buscamos la póliza por el uuid
                    Dim operPolizaCXC As CLS_OperacionInfo
                    'Si el UUID no fue registrado nuevamente por timbrado se busca con el numero de representación impresa
                    If ComprobanteInfo.UUID = String.Empty Then
                        ' Buscar línea de comprobante por su numero de representación impresa
                        operPolizaCXC = OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, ComprobanteInfo.FolioNumber)
                    Else
                        ' busquemos la póliza por el UUID
                        operPolizaCXC = OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, ComprobanteInfo.UUID)
                    End If

                    ' For a payment complement, the voucher's operation and book ids are
                    ' redirected to the receivable policy found by UUID. If no policy is found,
                    ' the original ids are kept.
                    If operPolizaCXC IsNot Nothing Then
                        ComprobanteInfo.OperationId = operPolizaCXC.Id
                        ComprobanteInfo.OperationBookId = operPolizaCXC.BookId
                    End If

                End If
                ' hay que invocar la Operacion
                OperacionInfo = OperacionDAO.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

                ' The SAT cancellation flag and timestamp are set on the operation only when the
                ' lookup returned one.
                If OperacionInfo IsNot Nothing Then
                    ' se modifica el estado de acuerdo si es cancelación o ajuste
                    ' el documento se convierte en documento emitido y se asigna la fecha de cancelación
                    OperacionInfo.IsCancelledonSAT = True
                    OperacionInfo.CancelledOnSAT = Now
                End If

                ' The operation update runs whether or not the lookup found an operation.
                OperacionDAO.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)

                ' llamada al servicio de consulta
                Dim InvoiceControlBal As Interfaces.CLS_InvoiceControlBAL = New Interfaces.CLS_InvoiceControlBAL

                ' The cancellation is forwarded to the Facturak service only after the invoice
                ' control record for this series, folio and RFC is deleted successfully.
                If InvoiceControlBal.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC) Then
                    Dim servicio As CLS_FacturakServiceProxy = New CLS_FacturakServiceProxy
                    servicio.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                End If

                ' Failures while syncing the remote project database are caught and discarded, so
                ' the local voucher update below still runs.
                Try

                    ' The remote sync happens only when a project id above zero is configured and
                    ' automatic sending is on.
                    If GeneralConfigInfo.IdGuardataProject > 0 Then

                        If GeneralConfigInfo.IsAutomaticSending2Guardata Then
                            Dim clsLicenseServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                            clsLicenseServiceProxy.LicenseServiceActive()

                            Dim ProjectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = (New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetProjectFromSys(GeneralConfigInfo.IdGuardataProject)

                            ' The locally stored project definition is preferred. The license
                            ' service is asked only when none is stored.
                            If ProjectInfo Is Nothing Then
                                ProjectInfo = clsLicenseServiceProxy.GetProject(GeneralConfigInfo.IdGuardataProject)
                            End If

                            ' The connection string points the gMaestra business object at the
                            ' project's own database rather than the local one.
                            Dim ConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                            Dim gMaestraBal = New CLS_gMaestraBAL() With {.ConnectionString = ConnectionString}
                            Dim gMaestraInfo = gMaestraBal.GetEntityObjectsByUUID(ComprobanteInfo.UUID)

                            ' A remote record counts as found only when its ID is above zero. It
                            ' is then marked cancelled and given the provider response as its
                            ' acknowledgement.
                            If (gMaestraInfo IsNot Nothing AndAlso gMaestraInfo.ID > 0) Then
                                gMaestraInfo.Cancelado = True
                                gMaestraInfo.Informacion = "Comprobante cancelado en SAT"
                                gMaestraInfo.AcuseCancelado = Result

                                Dim ComprobantesHechos = gMaestraBal.Save(gMaestraInfo, Nothing, Nothing)
                                ' The voucher is flagged as cancelled remotely only when Save
                                ' reports at least one affected record.
                                If (ComprobantesHechos > 0) Then
                                    ComprobanteInfo.IsCancelledInGuardata = True
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try

                ' These fields are set before the DAO call so that the update persists the
                ' cancellation flag, timestamp and provider response together.
                ComprobanteInfo.isCancelledSAT = True
                ComprobanteInfo.CancelledOnSAT = Now
                ComprobanteInfo.AcuseCancelado = Result
                m_ComprobanteDAO.UpdateStatusCanceladoOnSATCFDI(ComprobanteInfo)

            End If

            Return returnValue
        Catch ex As Exception
            Dim returnValue = -1
            Throw New Exception(String.Format("¡Error al cancelar el documento: {0}!", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Marks the voucher paid through two DAO updates, then copies the payment state onto the
    ''' linked operation. Exceptions are rethrown after being caught.
    ''' </summary>
    Public Function PagaComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Try

            ' Replaces the shared DAO field, so later wrapper calls on this instance use this new
            ' object.
            m_ComprobanteDAO = New CLS_ComprobanteDAO()

            ' An unset Date equals Nothing, its default value. In that case the payment time
            ' defaults to the current moment before both updates store it.
            If ComprobanteInfo.PaidOn = Nothing Then
                ComprobanteInfo.PaidOn = Now
            End If

            Dim returnValue = m_ComprobanteDAO.UpdateStatusPagado(ComprobanteInfo)

            ' The first update's return value is discarded. The second update's value becomes both
            ' the voucher Id and the method's result.
            returnValue = m_ComprobanteDAO.UpdateStatusPagado2(ComprobanteInfo)

            ComprobanteInfo.Id = returnValue

            Dim OperacionInfo As New CLS_OperacionInfo
            Dim OperacionDAOAux As New CLS_OperacionDAO
            Dim OperacionDAO As New CLS_OperacionDAO
            Dim SerieInfo As New CLS_SerieInfo
            Dim SerieBAL As New CLS_SerieBAL

            ' The series is resolved from FolioSeries so the operation can be found in the right
            ' series' tables.
            SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)

            OperacionInfo = OperacionDAO.GetOperacionByComprobante(SerieInfo, ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)

            ' When no operation is linked, only the voucher rows are updated. When one is, its
            ' scheduled, paid, date and payment status fields mirror the voucher's values, and it
            ' receives the same two-step update.
            If OperacionInfo IsNot Nothing Then
                OperacionInfo.IsProgramado = ComprobanteInfo.IsProgramado
                OperacionInfo.IsPaid = ComprobanteInfo.IsPaid
                OperacionInfo.PaidOn = ComprobanteInfo.PaidOn
                OperacionInfo.EstadoPagado = ComprobanteInfo.EstadoPagado
                OperacionDAO.UpdateStatusPagado(OperacionInfo)
                OperacionDAO.UpdateStatusPagado2(OperacionInfo)
            End If

            Return returnValue
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Delegates to the shared m_ComprobanteDAO field as it currently stands, without creating a
    ''' new one.
    ''' </summary>
    Public Function GetComprobantesTable(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Return m_ComprobanteDAO.GetComprobantesTable(Book_Name, Anio, Mes)
    End Function

    ''' <summary>
    ''' The date range and user are passed through as strings, exactly as the caller gives them.
    ''' </summary>
    Public Function GetComprobantesTable2(ByVal Book_Name As String, ByVal fini As String, ByVal ffin As String, ByVal usr As String) As DataTable
        Return m_ComprobanteDAO.GetComprobantesTable2(Book_Name, fini, ffin, usr)
    End Function

    ''' <summary>
    ''' These update wrappers return whatever Boolean the DAO reports for the book and id given.
    ''' </summary>
    Public Function UpdateValInterna(ByVal Book_Name As String, ByVal Id As Integer) As Boolean
        Return m_ComprobanteDAO.UpdateValInterna(Book_Name, Id)
    End Function

    Public Function UpdateSAP(Book_Name As String, UUID As String, DocSAP As String, MonSAP As String, ImporteSAP As String) As Boolean
        Return m_ComprobanteDAO.UpdateSAP(Book_Name, UUID, DocSAP, MonSAP, ImporteSAP)
    End Function


    Public Function UpdateComentario(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Return m_ComprobanteDAO.UpdateComentario(Book_Name, Id, Comment)
    End Function

    Public Function UpdateReferencia(ByVal Book_Name As String, ByVal Id As Integer, ByVal Comment As String) As Boolean
        Return m_ComprobanteDAO.UpdateReferencia(Book_Name, Id, Comment)
    End Function

    ''' <summary>
    ''' An overload that filters by date range and direction instead of book, year and month.
    ''' </summary>
    Public Function GetComprobantesTable(ByVal FechaInicial As DateTime, ByVal FechaFinal As DateTime, ByVal Direccion As CLS_ComprobanteInfo.eCFDDirection) As DataTable
        Return m_ComprobanteDAO.GetComprobantesTable(FechaInicial, FechaFinal, Direccion)
    End Function

    ''' <summary>
    ''' Uses its own local DAO and leaves the shared m_ComprobanteDAO field untouched.
    ''' </summary>
    Public Function GetComprobantesTableEx(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Dim CLS_CFDDAO As New CLS_ComprobanteDAO
        Return CLS_CFDDAO.GetComprobantesTableEx(Book_Name, Anio, Mes)
    End Function

    ''' <summary>
    ''' Overloaded by folio number string or by numeric voucher id. Both use the shared DAO field.
    ''' </summary>
    Public Function GetComprobanteRecibido(ByVal FolioNumber As String) As CLS_ComprobanteInfo
        Return m_ComprobanteDAO.GetComprobanteRecibido(FolioNumber)
    End Function

    Public Function GetComprobanteRecibido(ByVal ComprobanteId As Integer) As CLS_ComprobanteInfo
        Return m_ComprobanteDAO.GetComprobanteRecibido(ComprobanteId)
    End Function

    ''' <summary>
    ''' Replaces the shared DAO field before querying, which also changes the instance the later
    ''' delegating wrappers use.
    ''' </summary>
    Public Function GetComprobantesPendientesEnvioTable() As DataTable

        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesPendientesEnvioTable()
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetComprobantesPendientesEnvioTableSS() As DataTable

        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesPendientesEnvioTableSS()
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Overridable. Like the other getters that create a DAO, it replaces the shared field and
    ''' rethrows any error with Throw, which keeps the original stack.
    ''' </summary>
    Public Overridable Function GetComprobantesEmitidosTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable

        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable(Anio, Mes)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same as the emitted table getter, but it also passes a database name to the DAO.
    ''' </summary>
    Public Overridable Function GetComprobantesEmitidosTable33(ByVal Anio As Integer, ByVal Mes As Integer, ByVal BaseDatos As String) As DataTable

        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable33(Anio, Mes, BaseDatos)
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' FieldOperation is passed straight through to the DAO, which decides how it shapes the query.
    ''' </summary>
    Public Overridable Function GetComprobantesEmitidosWithOperationTable(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldOperation As String) As DataTable

        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesEmitidosWithOperationTable(Anio, Mes, FieldOperation)
        Catch ex As Exception
            Throw
        End Try

    End Function


#End Region

End Class
End Namespace
