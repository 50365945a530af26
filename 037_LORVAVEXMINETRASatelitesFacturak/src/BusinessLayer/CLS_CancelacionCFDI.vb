Imports CFDLib.Bussines.FacturaHandler
Imports Minetra_Logic
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DataLib
Imports LORVAVEX.EVRERA.GLOBAL
Imports PROCNASA



Namespace BusinessLayer
    ''' <summary>
    ''' Each instance builds its own set of business and data helpers in the constructor and keeps
    ''' them for reuse. Methods that reach a provider reload general configuration and the
    ''' certificate at their start, so a long-lived instance picks up configuration changes on each
    ''' batch call. Two helper fields share the type CLS_FacturasCancelacion_BAL and are separate
    ''' instances.
    ''' </summary>
    Public Class CLS_CancelacionCFDI

#Region "Constantes"

        ''' <summary>
        ''' These are text forms of the cancellation statuses. GetEnumEstatusCancelacion,
        ''' AceptarCancelacion and RechazarCancelacion compare against their own inline literals,
        ''' not against these constants, so editing a value here does not change how incoming status
        ''' text is parsed.
        ''' </summary>
        Public Structure sEstatusCancelacion
            Public Const Vigente As String = "VIGENTE"
            Public Const Cancelado As String = "CANCELADO"
            Public Const CanceladoSinAceptacion = "CANCELADO_SIN_ACEPTACION"
            Public Const CanceladoConAceptacion = "CANCELADO_CON_ACEPTACION"
            Public Const PlazoVencido As String = "PLAZO_VENCIDO"
            Public Const EnProceso As String = "EN_PROCESO"
            Public Const Rechazado As String = "RECHAZO"
            Public Const NoCancelable As String = "NO_CANCELABLE"
        End Structure

        Public Enum ComercioDigitalEstatusCancelacion
            Cancelado = 0
            EnProceso = 901
            Rechazado = 902
            NoCancelable = 903
        End Enum

        ''' <summary>
        ''' These are the keys passed to CLS_EmailTemplate.GetEmailTemplate. VerifyMailTemplate
        ''' creates a default template under each of the four names when none exists.
        ''' NotificarAdministrador and NotificarRespuestaAProveedor throw when the template they
        ''' need is not found, so VerifyMailTemplate should run before either of them.
        ''' </summary>
        Public Structure EmailTemplateNames
            Public Const SolicitudCancelacionFacturas As String = "SolicitudCancelacionFacturas"
            Public Const ConsultaCancelacionFacturas As String = "ConsultaCancelacionFacturas"
            Public Const AceptarCancelacionDeProveedor As String = "AceptarCancelacionDeProveedor"
            Public Const RechazarCancelacionDeProveedor As String = "RechazarCancelacionDeProveedor"
        End Structure

#Region "Series default"

        ''' <summary>
        ''' These series codes number each cancellation or status query. ObtenerEstatusDeCancelacion
        ''' uses Cancelacion and ConsultasCancelacion for issued invoices. AceptarCancelacion and
        ''' RechazarCancelacion use RecibidasCancelacion, and
        ''' ConsultarRespuestasPendientesAProveedores uses RecibidasConsultasCancelacion. The two
        ''' Verify series methods create them, and every method that reads one throws when its
        ''' series is absent.
        ''' </summary>
        Public Structure SeriesDefault
            Public Const Cancelacion As String = "CANC"
            Public Const ConsultasCancelacion As String = "CONS"
            Public Const RecibidasCancelacion As String = "CANCREC"
            Public Const RecibidasConsultasCancelacion As String = "CONSREC"
        End Structure

#End Region

#End Region

#Region "Variables miembro"

        ''' <summary>
        ''' ContabilizarCancelacion uses this helper to turn a series and folio into an operation
        ''' number; an empty or "0" result means no accounting is posted.
        ''' </summary>
        Dim m_OperacionBAL As CLS_OperacionBAL

        ''' <summary>
        ''' ConsultarRespuestasPendientesDeClientes uses this to write the cancelled flags and dates
        ''' onto the originating operation, keyed by the operation id and book id held on the
        ''' cancellation record.
        ''' </summary>
        Dim m_OperacionDAO As CLS_OperacionDAO
        ''' <summary>
        ''' This object writes the comprobante's status, acknowledgement and cancelled flags in
        ''' ConsultarRespuestasPendientesDeClientes. AutoCompletarInformacionComprobantes uses it to
        ''' map an operation type to a CFD type.
        ''' </summary>
        Dim m_ComprobanteDAO As CLS_ComprobanteDAO

        ''' <summary>
        ''' This object loads comprobantes by id and book id and applies a provider answer through
        ''' SetComprobanteEstatusCancelacion. Its CancelaComprobante cancels received invoices in
        ''' the received-invoice book.
        ''' </summary>
        Dim m_ComprobanteBAL As CLS_ComprobanteBAL

        ''' <summary>
        ''' This object reads and saves cancellation records for issued-invoice queries and status
        ''' updates. AceptarCancelacion and RechazarCancelacion read through this instance but save
        ''' through m_FacturasCancelacionBAL.
        ''' </summary>
        Dim m_CancelacionBAL As CLS_FacturasCancelacion_BAL

        ''' <summary>
        ''' This is the built-in accounts-receivable posting helper, used by ContabilizarCancelacion
        ''' only when idCxCProcesoDeContabilizacion is 0.
        ''' </summary>
        Dim m_CxC_ContabilizaFacturakBAL As SinfCore.BusinessLayer.CLS_ContabilizaFacturakBAL

        ''' <summary>
        ''' This field holds the active certificate. ConsultarRespuestasPendientesDeClientes,
        ''' AceptarCancelacion and RechazarCancelacion set it at their start.
        ''' ObtenerEstatusDeCancelacion reads it in the MFacturador branch without loading it, so
        ''' that branch depends on one of those methods having run first on the same instance.
        ''' </summary>
        Dim m_CertificadoInfo As CLS_CertificadoInfo

        ''' <summary>
        ''' This is the only helper created at declaration. It has no ConnectionString assigned.
        ''' ObtenerEstatusDeCancelacion uses it with an explicit transaction, and
        ''' ContabilizarCancelacion uses it without one.
        ''' </summary>
        Dim m_SerieBAL As New CLS_SerieBAL

        ''' <summary>
        ''' This supplies GetCertificadoActivo(Now); a Nothing result makes the calling method throw
        ''' before any provider call.
        ''' </summary>
        Dim m_CertificateBAL As CLS_CertificadoBAL

        ''' <summary>
        ''' This object loads the general configuration into gGeneralConfig, which is shared state
        ''' read across this class and replaced on each load.
        ''' </summary>
        Dim m_GeneralConfigBAL As CLS_GeneralConfigBAL

        ''' <summary>
        ''' Only ConsultarRespuestasPendientesAProveedores uses this instance for the company RFC;
        ''' AceptarCancelacion and RechazarCancelacion create their own CLS_CompaniaBAL.
        ''' </summary>
        Dim m_CompaniaBAL As CLS_CompaniaBAL

        ''' <summary>
        ''' This second instance of the cancellation helper saves records in the supplier-side
        ''' methods and lists records in AutoCompletarInformacionComprobantes. It is kept apart from
        ''' m_CancelacionBAL, so the two never share internal state.
        ''' </summary>
        Dim m_FacturasCancelacionBAL As CLS_FacturasCancelacion_BAL

#End Region

        ''' <summary>
        ''' Fields start as Nothing on a new instance, so each check creates its helper; m_SerieBAL
        ''' already exists from its declaration. Constructing the class also reads the general
        ''' configuration from the database. Nothing here catches an exception from that read, so
        ''' any such exception propagates out of New.
        ''' </summary>
        Public Sub New()
            ' A fresh instance has no ConnectionString, so this line sets it to the system
            ' connection string. A caller can override the property after construction, and the
            ' transactions and series helpers created later read it at the time they are built.
            If String.IsNullOrWhiteSpace(ConnectionString) Then ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            If m_GeneralConfigBAL Is Nothing Then m_GeneralConfigBAL = New CLS_GeneralConfigBAL
            ' ConsultarRespuestasPendientesDeClientes, ConsultarRespuestasPendientesAProveedores,
            ' AceptarCancelacion and RechazarCancelacion load this again before use.
            ' ObtenerEstatusDeCancelacion, ContabilizarCancelacion and
            ' AutoCompletarInformacionComprobantes read whatever gGeneralConfig holds at that
            ' moment.
            gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion
            If m_CompaniaBAL Is Nothing Then m_CompaniaBAL = New CLS_CompaniaBAL
            If m_FacturasCancelacionBAL Is Nothing Then m_FacturasCancelacionBAL = New CLS_FacturasCancelacion_BAL
            If m_CertificateBAL Is Nothing Then m_CertificateBAL = New CLS_CertificadoBAL
            If m_ComprobanteBAL Is Nothing Then m_ComprobanteBAL = New CLS_ComprobanteBAL
            If m_ComprobanteDAO Is Nothing Then m_ComprobanteDAO = New CLS_ComprobanteDAO
            If m_CancelacionBAL Is Nothing Then m_CancelacionBAL = New CLS_FacturasCancelacion_BAL
            If m_OperacionDAO Is Nothing Then m_OperacionDAO = New CLS_OperacionDAO
            If m_OperacionBAL Is Nothing Then m_OperacionBAL = New CLS_OperacionBAL
            If m_CxC_ContabilizaFacturakBAL Is Nothing Then m_CxC_ContabilizaFacturakBAL = New SinfCore.BusinessLayer.CLS_ContabilizaFacturakBAL
        End Sub

#Region "Propiedades"

        ''' <summary>
        ''' This is a late-bound object. The instance overload of CancelarEnGuardata acts only when
        ''' its runtime type name is exactly CLS_Interface2Guardata, and then calls StartCancelacion
        ''' on it. While it is Nothing, that overload returns without doing anything or reporting
        ''' anything.
        ''' </summary>
        Public Property Interface2Guardata As Object
        ''' <summary>
        ''' This is a late-bound object whose SendByMailSelector is called by EnviarAcuse. If it is
        ''' still Nothing when EnviarAcuse reaches that call, the call throws and EnviarAcuse
        ''' rethrows the error with its own prefix.
        ''' </summary>
        Public Property InvoiceFunctions As Object
        Public Property ConnectionString As String

        ''' <summary>
        ''' Both Consultar methods reset this to Nothing first, so after a call it reflects only
        ''' that call. For clients it lists every record attempted, including ones whose query
        ''' failed. For suppliers it holds the list the provider returned. It stays Nothing when a
        ''' pass finds nothing or fails before listing.
        ''' </summary>
        Dim m_LastConsultedUUIDs As List(Of String)
        ''' <summary>
        ''' The property returns the field's own list instance, so a caller that changes the list
        ''' changes what the next read of LastConsultedUUIDs shows.
        ''' </summary>
        Public ReadOnly Property LastConsultedUUIDs As List(Of String)
            Get
                Return m_LastConsultedUUIDs
            End Get
        End Property

#End Region

#Region "Funciones"

        ''' <summary>
        ''' Five statuses count as a finished cancellation: Cancelado, CanceladoSinAceptacion,
        ''' CanceladoConAceptacion, AceptacionCancelacion and PlazoVencido. Ninguno, EnProceso,
        ''' SolicitudRechazada and RechazoCancelacion return False. Both the client batch and
        ''' ObtenerEstatusDeCancelacion use this to decide whether to take a cancellation folio and
        ''' mark records cancelled, so adding a status here changes both.
        ''' </summary>
        Public Shared Function IsCancelled(ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion)
            Try
                Select Case EstatusCancelacion
                    Case CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado,
                         CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion,
                         CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion,
                         CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion,
                         CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                        Return True
                End Select

                Return False
            Catch ex As Exception
                Throw New Exception(String.Format("IsCancelled: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' This gives display text for progress messages. Unlike IsCancelled, it also labels
        ''' in-process and rejected states. Any enum value without a case returns String.Empty
        ''' rather than throwing.
        ''' </summary>
        Public Shared Function GetEstatusCancelacion(ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As String
            Select Case EstatusCancelacion
                Case CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
                    Return "Vigente"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                    Return "Cancelado"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                    Return "Cancelado Sin Aceptación"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                    Return "Cancelado Con Aceptación"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                    Return "Aceptación Cancelación"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                    Return "Plazo Vencido"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                    Return "En Proceso"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                    Return "Solicitud Rechazada"
                Case CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                    Return "Rechazo Cancelación"
            End Select

            Return String.Empty
        End Function

        ''' <summary>
        ''' This returns False as soon as it finds a live dependent document. First it checks
        ''' related documents matched by this comprobante's series, folio and UUID: a related
        ''' comprobante that loads, has a UUID and is not cancelled on SAT blocks cancellation. Then
        ''' it checks payment rows for the UUID: a row with a PUUID and IsCancelled false blocks it
        ''' too. With no relations and no payments, the result is True.
        ''' </summary>
        Public Function EsCancelable(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                Dim DocumentoRelacionDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DocumentoRelacionDAO
                ' The UUID is placed inside a SQL filter fragment with each single quote doubled,
                ' so a value such as ab'c becomes 'ab''c' in the condition.
                Dim ComprobantesRelacionadosTable = DocumentoRelacionDAO.GetDocumentosRelacionTableBySerieAndFolio(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, $"and UUID = '{Replace(ComprobanteInfo.UUID, "'", "''")}'")
                If ComprobantesRelacionadosTable IsNot Nothing AndAlso ComprobantesRelacionadosTable.Count > 0 Then
                    For Each Relacion As CLS_DocumentoRelacionInfo In ComprobantesRelacionadosTable
                        Dim tmpComprobanteInfo As New CLS_ComprobanteInfo
                        tmpComprobanteInfo.Id = Relacion.ComprobanteId
                        tmpComprobanteInfo.ComprobanteBookId = Relacion.ComprobanteBookId
                        ' Only Id and ComprobanteBookId are set as the lookup key.
                        ' GetComprobante's result replaces the temporary object, and a Nothing
                        ' result or a blank UUID does not block cancellation.
                        tmpComprobanteInfo = m_ComprobanteBAL.GetComprobante(tmpComprobanteInfo)

                        If tmpComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(tmpComprobanteInfo.UUID) AndAlso Not tmpComprobanteInfo.isCancelledSAT Then Return False
                    Next
                End If

                Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
                Dim ComprobantesRelacionadosPagoTable = RecepcionPagosBAL.GetComprobantesByUUID(ComprobanteInfo.UUID)
                If ComprobantesRelacionadosPagoTable IsNot Nothing AndAlso ComprobantesRelacionadosPagoTable.Rows.Count > 0 Then
                    For Each Row As DataRow In ComprobantesRelacionadosPagoTable.Rows
                        ' CBool on a DBNull IsCancelled value throws an InvalidCastException. The
                        ' Catch below rethrows it prefixed with EsCancelable.
                        If Not String.IsNullOrWhiteSpace(Row("PUUID").ToString) AndAlso Not CBool(Row("IsCancelled")) Then Return False
                    Next
                End If

                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("EsCancelable: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The result starts as False and becomes True only when every exemption fails. That means
        ''' a Total above 5000; a type that is not Nomina, Egreso, Traslado, Pago or a retención; a
        ''' receptor RFC other than the two fixed values; and a stamp at least 72 hours old.
        ''' Example: Total 6000, an Ingreso type, stamped 80 hours ago gives True; the same invoice
        ''' stamped 10 hours ago gives False.
        ''' </summary>
        Public Function RequiereAceptacion(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                RequiereAceptacion = False
                ' The boundary is inclusive: a Total of exactly 5000 returns False, while 5000.01
                ' goes on to the type checks.
                If ComprobanteInfo.Total <= 5000 Then
                    Return False
                End If

                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                ' If GetTipoComprobante returns Nothing, reading TC.TipoCfd on the next line
                ' throws, and the Catch rethrows it with the RequiereAceptacion prefix.
                Dim TC = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                If TC.TipoCfd = TypeCFD.Nomina Then Return False
                If TC.TipoCfd = TypeCFD.Egreso Then Return False
                If TC.TipoCfd = TypeCFD.Traslado Then Return False
                If TC.IsRetencion OrElse TC.TipoCfd = TypeCFD.Pago Then Return False
                If ComprobanteInfo.ReceptorRfc = "XAXX010101000" Then Return False
                If ComprobanteInfo.ReceptorRfc = "XEXX010101000" Then Return False

                ' This compares against local Now. If FechaTimbrado is 10:00 on a Monday,
                ' AddHours(72) gives 10:00 on Thursday: before that moment the method returns
                ' False, and from then on it returns True.
                If ComprobanteInfo.FechaTimbrado.AddHours(72) > Now Then Return False
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("RequiereAceptacion: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The text is trimmed, uppercased, spaces become underscores, and the result goes through
        ''' RemoveSpecialCharacters before matching, so " en proceso " matches EN_PROCESO. Unknown
        ''' text returns Ninguno, and ActualizarEstatusCfdi treats Ninguno as "skip this record". A
        ''' Nothing argument throws on Trim.
        ''' </summary>
        Public Shared Function GetEnumEstatusCancelacion(ByVal EstatusCancelacion As String) As CLS_ComprobanteInfo.eEstatusCancelacion
            Dim EstatusCancelacion_ = LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(EstatusCancelacion.Trim.ToUpper.Replace(" ", "_"))
            Select Case EstatusCancelacion_
                Case "CANCELADO"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                Case "CANCELADO_SIN_ACEPTACION"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                Case "CANCELADO_CON_ACEPTACION"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                Case "ACEPTACION_CANCELACION"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                Case "PLAZO_VENCIDO"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                Case "EN_PROCESO"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                Case "SOLICITUD_RECHAZADA"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                Case "RECHAZO_CANCELACION"
                    Return CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
            End Select

            Return CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
        End Function

        ''' <summary>
        ''' This uses the same normalization, but the result is compared against the enum member
        ''' names themselves. Select Case True takes the first comparison that is true, so renaming
        ''' a member of eEsCancelable changes which text matches. Text that matches no member
        ''' returns NINGUNO.
        ''' </summary>
        Public Shared Function GetEnumEsCancelable(ByVal EsCancelable As String) As CLS_ComprobanteInfo.eEsCancelable
            Dim EsCancelable_ = LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(EsCancelable.Trim.ToUpper.Replace(" ", "_"))

            Select Case True
                Case EsCancelable_ = CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION.ToString
                    Return CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION
                Case EsCancelable_ = CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_CON_ACEPTACION.ToString
                    Return CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_CON_ACEPTACION
                Case EsCancelable_ = CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE.ToString
                    Return CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE
            End Select

            Return CLS_ComprobanteInfo.eEsCancelable.NINGUNO
        End Function

        ''' <summary>
        ''' This is the batch pass over issued invoices waiting for the customer. Horas filters the
        ''' record search when no UUIDs are given; a non-empty UUID list replaces that search.
        ''' Result drops to False when setup or a status query fails; errors in the later steps are
        ''' only logged. Mensajes is ByRef and is created when passed Nothing. With ThrowExceptions,
        ''' the first query failure ends the pass, and the outer Catch adds a second message line
        ''' for it before rethrowing.
        ''' </summary>
        Public Function ConsultarRespuestasPendientesDeClientes(ByVal Horas As Integer, ByRef Mensajes As List(Of String), Optional UUIDs As List(Of String) = Nothing, Optional ThrowExceptions As Boolean = False) As Boolean
            Dim Result = True

            If Mensajes Is Nothing Then Mensajes = New List(Of String)

            Try
                m_LastConsultedUUIDs = Nothing
                ' The certificate is loaded here because ObtenerEstatusDeCancelacion's MFacturador
                ' branch reads m_CertificadoInfo from this instance.
                m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
                If m_CertificadoInfo Is Nothing Then
                    Throw New Exception("No se fue posible cargar el Certificado.")
                End If

                gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion
                If gGeneralConfig Is Nothing Then
                    Throw New Exception("No se fue posible cargar la configuración general.")
                End If

                Dim CancelacionInfoList As List(Of CLS_FacturasCancelacion_Info) = Nothing
                ' The search by hours and the search by UUID both restrict to
                ' RespuestaPendienteDeCliente records in EnProceso status, so records that already
                ' reached another status are not picked up again.
                If UUIDs Is Nothing OrElse UUIDs.Count <= 0 Then
                    CancelacionInfoList = m_CancelacionBAL.GetEntityObjects(CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso, Horas)
                Else
                    CancelacionInfoList = m_CancelacionBAL.GetCancelacionesInfo(UUIDs, CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso)
                End If

                If CancelacionInfoList IsNot Nothing AndAlso CancelacionInfoList.Count > 0 Then
                    Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} Cancelaciones pendientes por respuesta de clientes: {CancelacionInfoList.Count}")
                    ' The list is created only when there is work, so LastConsultedUUIDs stays
                    ' Nothing after a pass that found no records.
                    m_LastConsultedUUIDs = New List(Of String)

                    For Each CancelacionInfo As CLS_FacturasCancelacion_Info In CancelacionInfoList
                        Dim Cancelado As Boolean = False
                        Dim AcuseText As String = String.Empty
                        Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing

                        Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} Procesando comprobante. {CancelacionInfo.FolioSerie}{CancelacionInfo.FolioNumber}: {CancelacionInfo.UUID}")
                        ' The UUID is recorded before its query runs, so a UUID whose query throws
                        ' is still listed as consulted.
                        m_LastConsultedUUIDs.Add(CancelacionInfo.UUID)
                        Try
                            ComprobanteInfo = New CLS_ComprobanteInfo With {.Id = CancelacionInfo.ComprobanteId, .ComprobanteBookId = CancelacionInfo.ComprobanteBookId}
                            ComprobanteInfo = m_ComprobanteBAL.GetComprobante(ComprobanteInfo)

                            ' ObtenerEstatusDeCancelacion updates ComprobanteInfo in place and
                            ' saves a detail entry in its own transaction. It can throw after
                            ' committing when the comprobante is not cancellable; in that case
                            ' Cancelado stays False, but the status it already set on both objects
                            ' is still written in the next block.
                            CancelacionInfo.EstatusCancelacion = ObtenerEstatusDeCancelacion(ComprobanteInfo, CancelacionInfo, AcuseText)

                            Cancelado = IsCancelled(CancelacionInfo.EstatusCancelacion)
                            Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} Estatus de cancelación: {GetEstatusCancelacion(CancelacionInfo.EstatusCancelacion)}")
                        Catch Ex1 As Exception
                            Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} {Ex1.Message}")
                            Result = False
                            If ThrowExceptions Then Throw New Exception(Ex1.Message)
                        End Try

                        Try
                            If Cancelado Then
                                ' Only records that reached a cancelled status get a cancellation
                                ' date and a cancelled operation. In-process records keep
                                ' EnProceso and are picked up again by a later pass.
                                CancelacionInfo.FechaCancelacion = Now

                                ' The record update is skipped when the status holds the enum's
                                ' zero value.
                                If CancelacionInfo.EstatusCancelacion <> 0 Then
                                    m_CancelacionBAL.UpdateEstatusCancelacion(CancelacionInfo)
                                End If

                                ' The operation is keyed by the ids on the cancellation record,
                                ' not by the loaded comprobante. It is marked cancelled both
                                ' locally and on SAT, with the same Now for both dates.
                                Dim OperacionInfo = New CLS_OperacionInfo
                                With OperacionInfo
                                    .Id = CancelacionInfo.OperacionId
                                    .BookId = CancelacionInfo.OperacionBookId
                                    .IsCancelled = True
                                    .IsCancelledonSAT = True
                                    .CancelledOn = Now
                                    .CancelledOnSAT = Now
                                    m_OperacionDAO.UpdateStatusCanceladoCFDI(OperacionInfo)
                                End With

                                ' These flags are set in memory; the UpdateStatusComprobante call
                                ' below receives the comprobante with them set.
                                With ComprobanteInfo
                                    .IsCancelled = True
                                    .CancelledOn = Now
                                    .isCancelledSAT = True
                                    .CancelledOnSAT = Now
                                End With
                            End If

                            If ComprobanteInfo IsNot Nothing Then
                                If Not String.IsNullOrWhiteSpace(AcuseText) Then ComprobanteInfo.AcuseCancelado = AcuseText

                                ' Statuses below zero are neither copied onto the comprobante nor
                                ' saved; zero and positive values are, whether or not the record
                                ' counts as cancelled.
                                If Not CancelacionInfo.EstatusCancelacion < 0 Then
                                    ComprobanteInfo.EstatusCancelacion = CancelacionInfo.EstatusCancelacion
                                    m_ComprobanteDAO.UpdateStatusComprobante(ComprobanteInfo)
                                End If
                            End If
                        Catch Ex2 As Exception
                            Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} {Ex2.Message}")
                        End Try

                        Try
                            'Cancelar en Facturak (Estatus y archivo XML)
                            If Cancelado Then
                                Dim InvoiceControlBAL As New CLS_InvoiceControlBAL
                                ' The proxy cancellation runs only when Delete returns True. A
                                ' False from either step adds no message, because only exceptions
                                ' reach Mensajes here.
                                Dim Cancel_OK = InvoiceControlBAL.Delete(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, ComprobanteInfo.EmisorRFC)

                                If Cancel_OK Then
                                    Dim fsp As New CLS_FacturakServiceProxy
                                    Cancel_OK = fsp.CancelaCFDI(ComprobanteInfo.EmisorRFC, ComprobanteInfo.UUID)
                                End If
                            End If
                        Catch Ex3 As Exception
                            Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} {Ex3.Message}")
                        End Try

                        ' The three follow-ups run only for cancelled records. Each has its own
                        ' Try, so a failure in the Guardata step, the accounting step or the
                        ' acknowledgement step is logged and the other steps still run.
                        If Cancelado AndAlso gGeneralConfig IsNot Nothing Then
                            If gGeneralConfig.IsAutomaticSending2Guardata Then
                                Dim m_ErrorText = String.Empty
                                Try
                                    Dim IsInGuardata As Boolean
                                    Dim IsCancelledInGuardata As Boolean
                                    If gGeneralConfig IsNot Nothing Then
                                        If gGeneralConfig.IdGuardataProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                            ' The call is made only with a project id above 0;
                                            ' with an id of 0 nothing is called and no message is
                                            ' added, even though automatic sending is on.
                                            CancelarEnGuardata(ComprobanteInfo.UUID, gGeneralConfig.IdGuardataProject, IsInGuardata, IsCancelledInGuardata)
                                        End If
                                    End If
                                    ' IsCancelledInGuardata becomes True only when the instance
                                    ' overload of CancelarEnGuardata reached StartCancelacion and
                                    ' got no error entries back.
                                    If IsCancelledInGuardata Then
                                        Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} Cancelado en Guardata.")
                                    End If
                                Catch ex As Exception
                                    m_ErrorText = ex.Message
                                End Try

                                If Not String.IsNullOrWhiteSpace(m_ErrorText) Then
                                    Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} {m_ErrorText}")
                                End If
                            End If

                            If gGeneralConfig.CxCContabilizaAutomatica Then
                                Dim msg_Conta As String = String.Empty
                                Try
                                    ' ContabilizarCancelacion returns an empty string when no
                                    ' posting applies, and an empty string adds no message.
                                    msg_Conta = ContabilizarCancelacion(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)
                                Catch ex As Exception
                                    msg_Conta = ex.Message
                                End Try

                                If Not String.IsNullOrWhiteSpace(msg_Conta) Then
                                    Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} {msg_Conta}")
                                End If
                            End If

                            If gGeneralConfig.IsAutoSendAcuse Then
                                Dim msg_Acuse = String.Empty
                                Try
                                    ' The receptor e-mail from the cancellation record is copied
                                    ' onto the comprobante, because EnviarAcuse hands the whole
                                    ' comprobante to the mail selector.
                                    ComprobanteInfo.Email = CancelacionInfo.EmailReceptor
                                    msg_Acuse = EnviarAcuse(ComprobanteInfo)
                                Catch ex As Exception
                                    msg_Acuse = ex.Message
                                End Try

                                If Not String.IsNullOrWhiteSpace(msg_Acuse) Then
                                    Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} {msg_Acuse}")
                                End If
                            End If
                        End If
                    Next
                Else
                    Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} Cancelaciones pendientes por respuesta de clientes: 0")
                End If
            Catch ex As Exception
                Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} ConsultarRespuestasPendientesDeClientes: {ex.Message}")
                Result = False
                If ThrowExceptions Then Throw New Exception(ex.Message)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' This refreshes received-invoice cancellations, then asks the provider which UUIDs still
        ''' wait for this company's answer and saves one detail entry per UUID. Mensajes is ByVal
        ''' and must not be Nothing, because both the success path and the error path append to it.
        ''' The method returns True after commit; on failure it rolls back and returns False, or
        ''' rethrows when ThrowExceptions is set.
        ''' </summary>
        Public Function ConsultarRespuestasPendientesAProveedores(Mensajes As List(Of String), Optional ThrowExceptions As Boolean = False) As Boolean
            Dim Tran As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction = Nothing

            Try
                m_LastConsultedUUIDs = Nothing
                ' This runs first, outside the transaction opened below, so its status updates
                ' stay saved even when the rest of this method fails.
                ActualizarEstatusCfdi(CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor)

                gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion
                If gGeneralConfig Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración general.")
                End If

                Dim CompaniaInfo = m_CompaniaBAL.GetCompaniaInfo()
                If CompaniaInfo Is Nothing Then
                    Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que esté configurado.")
                End If

                ' The company RFC is the receiver identity for the provider query and is stored as
                ' RFCReceptor on every record saved below.
                If String.IsNullOrWhiteSpace(CompaniaInfo.Rfc) Then
                    Throw New Exception("No está configurado el RFC de la compañia.")
                End If

                Dim FacturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim UUIDList As List(Of String) = Nothing
                Dim ConfigBAL As New CLS_ConfiguracionPacBAL
                Dim ConfigInfo = ConfigBAL.GetConfiguracionPAC

                ' The transaction covers reading the series and the folio control; the Save calls
                ' in the loop are not passed it.
                Tran = New LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
                Dim SerieFolioBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                ' The series is read once, so every UUID saved in this pass gets the same
                ' FolioNumber_ value, SerieFolioInfo.NextFolio.
                Dim SerieFolioInfo As CLS_SerieInfo = SerieFolioBAL.GetSerieFolio(SeriesDefault.RecibidasConsultasCancelacion, 0, Tran, False)
                If SerieFolioInfo Is Nothing Then
                    Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasConsultasCancelacion}.")
                End If

                Dim FolioControlBAL As New CLS_FoliosControlBAL With {.ConnectionString = ConnectionString}
                Dim FolioControlInfo As New CLS_FoliosControlInfo
                ' The folio check applies only under the CFD 3.3 configuration. It throws only
                ' when consumed exceeds purchased: 101 consumed of 100 fails, while 100 of 100
                ' passes.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDVersion33 Then
                    FolioControlInfo = FolioControlBAL.GetFoliosControl(Tran)
                    If FolioControlInfo Is Nothing OrElse FolioControlInfo.FolioConsumidos > FolioControlInfo.FoliosComprados Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasConsultasCancelacion))
                    End If
                End If

                ' Both branches make the same call with the PAC user and password, so every
                ' provider setting reaches this one query.
                Select Case gGeneralConfig.PSECFDIconsultas
                    Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SIPRED
                        UUIDList = FacturaHandler.InvoiceOneCancelacionesPendientesPorResponder(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, CompaniaInfo.Rfc)
                    Case Else
                        UUIDList = FacturaHandler.InvoiceOneCancelacionesPendientesPorResponder(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, CompaniaInfo.Rfc)
                End Select

                m_LastConsultedUUIDs = UUIDList

                Dim CountResult As Integer = 0
                If UUIDList IsNot Nothing Then
                    CountResult = UUIDList.Count
                End If

                Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} Cancelaciones pendientes por responder a proveedores: {CountResult}")
                If CountResult > 0 Then
                    Dim tmpDate As Date = Now
                    For Each tmpUUID As String In UUIDList
                        ' An existing record for the UUID is reused, and its earlier details are
                        ' kept; a new record is created only when none is found.
                        Dim CancelacionInfo As CLS_FacturasCancelacion_Info = m_FacturasCancelacionBAL.GetCancelacionInfo(tmpUUID)
                        If CancelacionInfo Is Nothing Then CancelacionInfo = New CLS_FacturasCancelacion_Info

                        With CancelacionInfo
                            .Tipo = CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                            .UUID = tmpUUID
                            ' FechaSolicitud is set only when it is at or before 1 January 1900. A
                            ' new record's default date qualifies, and an existing request date is
                            ' kept.
                            If CancelacionInfo.FechaSolicitud <= New Date(1900, 1, 1) Then .FechaSolicitud = tmpDate
                            ' The status is set back to EnProceso for every listed UUID, even when
                            ' ActualizarEstatusCfdi just updated that record, as long as the
                            ' provider still lists it as pending.
                            .EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                            .RFCReceptor = CompaniaInfo.Rfc
                        End With

                        Dim DetailInfo As New CLS_FacturasCancelacion_Info.DetailsInfo
                        With DetailInfo
                            .FechaConsulta_ = tmpDate
                            .Usuario_ = gUsuario.Login
                            .UUID_ = CancelacionInfo.UUID
                            .FolioSerie_ = SerieFolioInfo.Serie
                            .FolioNumber_ = SerieFolioInfo.NextFolio
                            ' The detail stores this fixed provider value whatever
                            ' PSECFDIconsultas is set to.
                            .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.SIPRED
                        End With

                        If CancelacionInfo.Details Is Nothing Then CancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                        CancelacionInfo.Details.Add(DetailInfo)

                        m_FacturasCancelacionBAL.Save(CancelacionInfo)
                    Next
                End If

                ' After commit and dispose, Tran is set to Nothing, so the Finally skips it. On an
                ' exception, the Catch rolls back and the Finally disposes.
                Tran.CommitTransaction()
                Tran.Dispose()
                Tran = Nothing

                Return True
            Catch ex As Exception
                If Tran IsNot Nothing Then Tran.RollBackTransaction()
                Mensajes.Add($"{Now.ToString("HH:mm:ss : fff")} ConsultarRespuestasPendientesAProveedores: {ex.Message}")
                If ThrowExceptions Then
                    Throw New Exception(String.Format("ConsultarRespuestasPendientesAProveedores: {0}", ex.Message))
                Else
                    Return False
                End If
            Finally
                If Tran IsNot Nothing Then Tran.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' This queries the provider for one issued invoice, applies the answer to ComprobanteInfo,
        ''' and appends a detail entry numbered from the cancellation series when cancelled, or from
        ''' the query series otherwise. It reads gGeneralConfig and m_CertificadoInfo without
        ''' loading them, so callers load both first. The return value is
        ''' ComprobanteInfo.EstatusCancelacion after the update. Every exception comes out prefixed
        ''' with the method name.
        ''' </summary>
        Public Function ObtenerEstatusDeCancelacion(ComprobanteInfo As CLS_ComprobanteInfo, CancelacionInfo As CLS_FacturasCancelacion_Info, ByRef AcuseXML As String) As CLS_ComprobanteInfo.eEstatusCancelacion
            Dim Tran As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction = Nothing

            Try
                Dim ConfigBAL As New CLS_ConfiguracionPacBAL
                Dim ConfigInfo = ConfigBAL.GetConfiguracionPAC

                Tran = New LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)

                Dim ConsultaSerieInfo = m_SerieBAL.GetSeriesBySerieWithTransact(SeriesDefault.Cancelacion, Tran)
                If ConsultaSerieInfo Is Nothing Then
                    Throw New Exception($"No se encontró la Serie para cancelaciones: {SeriesDefault.Cancelacion}")
                Else
                    ' The lock call is made for both series while the transaction is open and
                    ' before any folio is read from them; the transaction's commit or rollback
                    ' ends it.
                    LockBookByUpdate(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_SerieDAO.BookName, ConsultaSerieInfo.Id, Tran)
                End If

                ConsultaSerieInfo = m_SerieBAL.GetSeriesBySerieWithTransact(SeriesDefault.ConsultasCancelacion, Tran)
                If ConsultaSerieInfo Is Nothing Then
                    Throw New Exception($"No se encontró la Serie para consultas de Estatus de cancelación: {SeriesDefault.ConsultasCancelacion}")
                Else
                    LockBookByUpdate(LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_SerieDAO.BookName, ConsultaSerieInfo.Id, Tran)
                End If

                Dim FolioControlBAL As New CLS_FoliosControlBAL With {.ConnectionString = ConnectionString}
                Dim FolioControlInfo As CLS_FoliosControlInfo
                ' This is the same folio check as in the supplier pass: it throws only when
                ' FolioConsumidos exceeds FoliosComprados, and only under the CFD 3.3
                ' configuration.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDVersion33 Then
                    FolioControlInfo = FolioControlBAL.GetFoliosControl(Tran)
                    If FolioControlInfo Is Nothing OrElse FolioControlInfo.FolioConsumidos > FolioControlInfo.FoliosComprados Then
                        Throw New Exception("No hay folios disponibles. Favor de verificar.")
                    End If
                End If

                Dim ConsultaSerieFolioInfo As CLS_SerieInfo = Nothing
                Dim FacturaHandler As New CFDLib.Bussines.FacturaHandler
                Dim CfdiStatus As CFDLib.Bussines.FacturaHandler.CfdiStatusInfo = Nothing
                ' The provider value decides both the call and the credentials. ComercioDigital
                ' and NINGUNO use the Edicom query with the general configuration user.
                ' MFacturador calls a cancel method with the active certificate. The other listed
                ' values use the InvoiceOne query with the PAC configuration. Any other value
                ' leaves CfdiStatus Nothing, and the comprobante keeps the status it came in with.
                Select Case gGeneralConfig.PSECFDIconsultas
                    Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital,
                         LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.NINGUNO
                        CfdiStatus = FacturaHandler.EdicomConsultaCFDI(gGeneralConfig.CFDIEnProduccion, gGeneralConfig.UserName, gGeneralConfig.Password, CancelacionInfo.RFCEmisor, CancelacionInfo.RFCReceptor, CancelacionInfo.UUID, CancelacionInfo.Total)
                    Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.MFacturador
                        Dim warningBehavior As String = "cfdi3.3"
                        CfdiStatus = FacturaHandler.ComercioDigitalCancelaCFDI33(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, warningBehavior, CancelacionInfo.RFCEmisor, CancelacionInfo.UUID, m_CertificadoInfo.Password, System.Convert.ToBase64String(m_CertificadoInfo.KeyFileBytes), System.Convert.ToBase64String(m_CertificadoInfo.CetificateFileBytes), CancelacionInfo.EmailEmisor, CancelacionInfo.EmailReceptor, CancelacionInfo.RFCReceptor, CancelacionInfo.Total, CancelacionInfo.TipoComprobante)
                    Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne,
                         LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.PSC,
                         LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Finkok,
                         LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SIPRED
                        CfdiStatus = FacturaHandler.InvoiceOneConsultaCFDI(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, CancelacionInfo.UUID, CancelacionInfo.RFCEmisor, CancelacionInfo.RFCReceptor, CancelacionInfo.Total)
                End Select

                ' tmpResult stays True when no provider was called. A False result from
                ' SetComprobanteEstatusCancelacion does not stop the save; it only causes the
                ' exception thrown after commit, so the detail entry is kept.
                Dim tmpResult As Boolean = True
                If CfdiStatus IsNot Nothing Then
                    tmpResult = m_ComprobanteBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, CfdiStatus, gGeneralConfig.PSECFDIconsultas)
                End If

                Dim tmpSerieFolio As Long
                ' When the invoice is cancelled, an existing cancellation folio above 0 is reused;
                ' otherwise the series' next folio is taken. Example: FolioCancelacion 57 keeps 57
                ' on a repeated query, while FolioCancelacion 0 with NextFolio 120 stores 120.
                If IsCancelled(ComprobanteInfo.EstatusCancelacion) Then
                    ConsultaSerieFolioInfo = m_SerieBAL.GetSerieFolio(SeriesDefault.Cancelacion, ComprobanteInfo.FolioCancelacion, Tran, False)
                    tmpSerieFolio = If(ComprobanteInfo.FolioCancelacion > 0, ComprobanteInfo.FolioCancelacion, ConsultaSerieFolioInfo.NextFolio)

                    ComprobanteInfo.FolioCancelacion = tmpSerieFolio

                    ' The provider name in CfdiStatus.PAC is parsed into PSECFDICAN. Text that is
                    ' no enum name makes TryParse leave the enum's default value there.
                    If CfdiStatus IsNot Nothing Then [Enum].TryParse(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI)(CfdiStatus.PAC, ComprobanteInfo.PSECFDICAN)
                Else
                    ' When the invoice is not cancelled, the query series always supplies its next
                    ' folio; the comprobante's FolioCancelacion is left untouched.
                    ConsultaSerieFolioInfo = m_SerieBAL.GetSerieFolio(SeriesDefault.ConsultasCancelacion, 0, Tran, False)
                    tmpSerieFolio = ConsultaSerieFolioInfo.NextFolio
                End If

                ' This status is copied before the save so the stored cancellation record matches
                ' the comprobante. It is also what the caller sees on CancelacionInfo if the
                ' not-cancellable exception follows.
                CancelacionInfo.EstatusCancelacion = ComprobanteInfo.EstatusCancelacion

                Dim DetailInfo As New CLS_FacturasCancelacion_Info.DetailsInfo
                With DetailInfo
                    .FechaConsulta_ = Now
                    .Usuario_ = gUsuario.Login
                    .UUID_ = CancelacionInfo.UUID
                    .FolioSerie_ = ConsultaSerieFolioInfo.Serie
                    .FolioNumber_ = tmpSerieFolio
                    ' This is the same parse as for PSECFDICAN. When no provider was called,
                    ' PSECFDI_ keeps its default.
                    If CfdiStatus IsNot Nothing Then [Enum].TryParse(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI)(CfdiStatus.PAC, .PSECFDI_)
                End With

                If CancelacionInfo.Details Is Nothing Then CancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                CancelacionInfo.Details.Add(DetailInfo)
                m_CancelacionBAL.Save(CancelacionInfo)

                Tran.CommitTransaction()
                Tran.Dispose()
                Tran = Nothing

                ' This is thrown only after commit, so the status and detail from this query are
                ' already saved. The Catch finds Tran set to Nothing and does not roll back.
                If Not tmpResult Then Throw New Exception($"El comprobante Serie: {ComprobanteInfo.FolioSeries} Folio: {ComprobanteInfo.FolioNumber} No es cancelable. Primero cancele los documentos relacionados.")

                Return ComprobanteInfo.EstatusCancelacion
            Catch ex As Exception
                ' A rollback happens only when the failure came before the commit; the Finally
                ' then disposes the transaction.
                If Tran IsNot Nothing Then Tran.RollBackTransaction()
                Throw New Exception($"ObtenerEstatusDeCancelacion: {ex.Message}")
            Finally
                If Tran IsNot Nothing Then Tran.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' For each pending record of the given type, this asks GetCfdiStatus and writes the answer
        ''' back. Rows are skipped when an RFC or the UUID is blank, when no status text comes back,
        ''' when Estado is NO_ENCONTRADO, or when the status text maps to Ninguno. Any exception
        ''' inside one row is caught and the loop moves on; only a failure loading the list
        ''' surfaces, prefixed with the method name.
        ''' </summary>
        Public Sub ActualizarEstatusCfdi(TipoPendiente As CLS_FacturasCancelacion_Info.eTipoCancelacion)
            Try
                Dim Cancelacion_BAL As New CLS_FacturasCancelacion_BAL
                Dim dtxPorResponder = Cancelacion_BAL.GetCancelacionesPendientes(TipoPendiente, True)

                If dtxPorResponder IsNot Nothing AndAlso dtxPorResponder.Rows.Count > 0 Then
                    Dim ReceivedCFDDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO
                    Dim tmpBook As New CLS_Book
                    ' This is checked once per call. When the received-invoice book exists, each
                    ' cancelled UUID is also cancelled there through CancelaComprobante.
                    Dim IsRecepcionPagosInstalled As Boolean = tmpBook.ChkifBookExists("eFact_ReceivedCFD")

                    For Each Row As DataRow In dtxPorResponder.Rows
                        Try
                            Dim tmpCancelacionInfo As New CLS_FacturasCancelacion_Info
                            With tmpCancelacionInfo
                                .Id = Row("NUM_DOC").ToString
                                .RFCEmisor = Row("RFCEmisor").ToString
                                .RFCReceptor = Row("RFCReceptor").ToString
                                .Total = Row("Total").ToString
                                .UUID = Row("UUID").ToString
                            End With

                            With tmpCancelacionInfo
                                If Not String.IsNullOrWhiteSpace(.RFCEmisor) AndAlso Not String.IsNullOrWhiteSpace(.RFCReceptor) AndAlso
                                   Not String.IsNullOrWhiteSpace(.UUID) Then
                                    Dim Status = CLS_ComprobanteBAL.GetCfdiStatus(.RFCEmisor, .RFCReceptor, .Total, .UUID)
                                    If Status IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(Status.EstatusCancelacion) Then
                                        ' Estado goes through the same normalization as the status
                                        ' text, so "No Encontrado" also matches and the row is
                                        ' skipped without an update.
                                        If LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(Status.Estado.Trim.ToUpper.Replace(" ", "_")) = "NO_ENCONTRADO" Then Continue For

                                        tmpCancelacionInfo.EstatusCancelacion = GetEnumEstatusCancelacion(Status.EstatusCancelacion)
                                        If tmpCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno Then Continue For

                                        ' This local Boolean hides the shared IsCancelled function
                                        ' inside the block. It is True only when Estado is exactly
                                        ' CANCELADO after trimming and uppercasing, whatever the
                                        ' cancellation status says.
                                        Dim IsCancelled As Boolean = Status.Estado.Trim.ToUpper = "CANCELADO"
                                        tmpCancelacionInfo.MotivoCancelacion = Status.EstatusCancelacion

                                        If IsCancelled Then
                                            tmpCancelacionInfo.FechaCancelacion = Now
                                            ' For PlazoVencido, a suffix is added to the reason:
                                            ' status text "Plazo vencido" becomes "Plazo vencido.
                                            ' No se respondió antes de 72hrs". An empty reason
                                            ' gets the suffix with no leading separator.
                                            If tmpCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido Then
                                                If Not String.IsNullOrWhiteSpace(tmpCancelacionInfo.MotivoCancelacion) Then tmpCancelacionInfo.MotivoCancelacion += ". "
                                                tmpCancelacionInfo.MotivoCancelacion += "No se respondió antes de 72hrs"
                                            End If
                                        End If

                                        ' The update runs for every recognised status, cancelled
                                        ' or not; only cancelled rows get a FechaCancelacion.
                                        Cancelacion_BAL.UpdateEstatusCancelacion(tmpCancelacionInfo)

                                        If IsCancelled Then
                                            If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                                Dim tmpComprobanteInfo As New CLS_ComprobanteInfo With {.UUID = tmpCancelacionInfo.UUID, .CancelledOnSAT = tmpCancelacionInfo.FechaCancelacion}
                                                ' This calls the shared overload with ThrowException
                                                ' False, so any error there is dropped without
                                                ' affecting this row or the loop.
                                                CancelarEnGuardata(tmpComprobanteInfo, gGeneralConfig.IdGuardataProject, False)
                                            End If

                                            If IsRecepcionPagosInstalled Then
                                                Dim ComprobanteInfo As CLS_ComprobanteInfo = ReceivedCFDDAO.GetComprobante(tmpCancelacionInfo.UUID)
                                                If ComprobanteInfo IsNot Nothing Then
                                                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                                                    Dim TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                                                    ' The second argument is True when the document
                                                    ' type's TipoOperacion is Pago. If
                                                    ' GetTipoComprobante returns Nothing, this line
                                                    ' throws and the row-level Catch skips to the next
                                                    ' row.
                                                    m_ComprobanteBAL.CancelaComprobante(ComprobanteInfo, TipoComprobanteInfo.TipoOperacion = TipoOperacion.Pago)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        Catch
                            Continue For
                        End Try
                    Next
                End If
            Catch ex As Exception
                Throw New Exception($"ActualizarEstatusCfdi: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' This sends this company's acceptance for one received UUID, passing the active
        ''' certificate's PFX, and records each returned status. The transaction covers reading the
        ''' series and folio control and is committed right after the provider call. The saves and
        ''' follow-ups after the commit run without it, so a failure partway leaves earlier entries
        ''' saved and is rethrown with the method name.
        ''' </summary>
        Public Sub AceptarCancelacion(UUID As String, Optional Motivo As String = "")
            Dim Tran As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction = Nothing

            Try
                Try
                    If String.IsNullOrWhiteSpace(UUID) Then
                        Throw New Exception("No se recibió el UUID de un comprobante para cancelar.")
                    End If

                    m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
                    If m_CertificadoInfo Is Nothing Then
                        Throw New Exception("No fue posible cargar el Certificado. Verifique que este configurado.")
                    End If

                    gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion
                    If gGeneralConfig Is Nothing Then
                        Throw New Exception("No fue posible cargar la configuración general.")
                    End If

                    Dim CompaniaBAL As New CLS_CompaniaBAL
                    Dim CompaniaInfo = CompaniaBAL.GetCompaniaInfo()
                    If CompaniaInfo Is Nothing Then
                        Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que este configurado.")
                    End If

                    Dim ConfigBAL As New CLS_ConfiguracionPacBAL
                    Dim ConfigInfo = ConfigBAL.GetConfiguracionPAC

                    Tran = New LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
                    Dim SerieFolioBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                    ' The series is read once, so every returned status gets the same FolioNumber_
                    ' and the same series in its detail.
                    Dim SerieFolioInfo As CLS_SerieInfo = SerieFolioBAL.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, Tran, False)
                    If SerieFolioInfo Is Nothing Then
                        Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasCancelacion}.")
                    End If

                    Dim FolioControlBAL As New CLS_FoliosControlBAL With {.ConnectionString = ConnectionString}
                    Dim FolioControlInfo As New CLS_FoliosControlInfo
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDVersion33 Then
                        FolioControlInfo = FolioControlBAL.GetFoliosControl(Tran)
                        If FolioControlInfo Is Nothing OrElse FolioControlInfo.FolioConsumidos > FolioControlInfo.FoliosComprados Then
                            Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasCancelacion))
                        End If
                    End If

                    Dim Handler As New CFDLib.Bussines.FacturaHandler
                    Dim CfdiStatusList As List(Of CfdiStatusInfo)
                    Select Case gGeneralConfig.PSECFDIconsultas
                        Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SIPRED
                            ' Both branches make the same call with the company RFC, a one-element
                            ' UUID array and the certificate's PFX file and password.
                            CfdiStatusList = Handler.InvoiceOneAceptaCancelacion(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, CompaniaInfo.Rfc, {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                        Case Else
                            CfdiStatusList = Handler.InvoiceOneAceptaCancelacion(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, CompaniaInfo.Rfc, {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                    End Select

                    Tran.CommitTransaction()
                    Tran.Dispose()
                    Tran = Nothing

                    If CfdiStatusList IsNot Nothing Then
                        Dim ReceivedCFDDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO
                        Dim tmpBook As New CLS_Book
                        Dim IsRecepcionPagosInstalled As Boolean = tmpBook.ChkifBookExists("eFact_ReceivedCFD")

                        For Each CfdiStatus As CfdiStatusInfo In CfdiStatusList
                            Dim EstatusCancelacion As String
                            ' The text is trimmed, spaces become underscores, it goes through
                            ' RemoveSpecialCharacters, and then it is uppercased, so " Plazo
                            ' Vencido " compares as PLAZO_VENCIDO.
                            EstatusCancelacion = LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(CfdiStatus.EstatusCancelacion.Trim.Replace(" ", "_")).ToUpper

                            Dim IsCancelledbySAT As Boolean = False
                            ' A cancellation record must already exist for each UUID the provider
                            ' returns; otherwise the property reads below throw and the whole
                            ' method fails.
                            Dim tmpCancelacionInfo As CLS_FacturasCancelacion_Info = m_CancelacionBAL.GetCancelacionInfo(CfdiStatus.UUID)

                            ' Only ACEPTACION and PLAZO_VENCIDO count as cancelled and set the
                            ' date and the Motivo. Any other text leaves the record's status
                            ' unchanged, but a detail entry is still added and saved.
                            If EstatusCancelacion = "ACEPTACION" Then
                                IsCancelledbySAT = True
                                tmpCancelacionInfo.FechaCancelacion = CfdiStatus.Fecha
                                tmpCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                                tmpCancelacionInfo.MotivoCancelacion = Motivo
                            ElseIf EstatusCancelacion = "PLAZO_VENCIDO" Then
                                IsCancelledbySAT = True
                                tmpCancelacionInfo.FechaCancelacion = CfdiStatus.Fecha
                                tmpCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                                tmpCancelacionInfo.MotivoCancelacion = Motivo
                            End If

                            Dim DetailInfo As New CLS_FacturasCancelacion_Info.DetailsInfo
                            With DetailInfo
                                ' The consultation date is the provider's Fecha, not local Now,
                                ' unlike the client-side details.
                                .FechaConsulta_ = CfdiStatus.Fecha
                                .Usuario_ = gUsuario.Login
                                .UUID_ = tmpCancelacionInfo.UUID
                                .FolioSerie_ = SerieFolioInfo.Serie
                                .FolioNumber_ = SerieFolioInfo.NextFolio
                                .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.SIPRED
                            End With

                            If tmpCancelacionInfo.Details Is Nothing Then tmpCancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            tmpCancelacionInfo.Details.Add(DetailInfo)

                            m_FacturasCancelacionBAL.Save(tmpCancelacionInfo)

                            If IsCancelledbySAT Then
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                    ' The acknowledgement XML and the provider date go to the
                                    ' Guardata row through this temporary comprobante, which
                                    ' carries only these three values.
                                    Dim tmpComprobanteInfo As New CLS_ComprobanteInfo With {.UUID = CfdiStatus.UUID, .AcuseCancelado = CfdiStatus.AcuseXml, .CancelledOnSAT = CfdiStatus.Fecha}
                                    CancelarEnGuardata(tmpComprobanteInfo, gGeneralConfig.IdGuardataProject, False)
                                End If

                                If IsRecepcionPagosInstalled Then
                                    Dim ComprobanteInfo As CLS_ComprobanteInfo = ReceivedCFDDAO.GetComprobante(CfdiStatus.UUID)

                                    If ComprobanteInfo IsNot Nothing Then
                                        Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                                        Dim TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                                        'Cancelar en RP
                                        m_ComprobanteBAL.CancelaComprobante(ComprobanteInfo, TipoComprobanteInfo.TipoOperacion = TipoOperacion.Pago)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    If Tran IsNot Nothing Then Tran.RollBackTransaction()
                    Throw New Exception($"AceptarCancelacion: {ex.Message}")
                End Try
            Finally
                If Tran IsNot Nothing Then Tran.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' This follows the same steps as AceptarCancelacion but sends a rejection. A RECHAZO
        ''' answer sets RechazoCancelacion and the Motivo with no cancellation date and no
        ''' follow-ups. Only PLAZO_VENCIDO counts as cancelled and triggers the Guardata and
        ''' received-invoice cancellation. As in AceptarCancelacion, the transaction is committed
        ''' before the answers are processed.
        ''' </summary>
        Public Sub RechazarCancelacion(UUID As String, Optional Motivo As String = "")
            Dim Tran As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction = Nothing

            Try
                Try
                    If String.IsNullOrWhiteSpace(UUID) Then
                        Throw New Exception("No se recibió el UUID de un comprobante para cancelar.")
                    End If

                    m_CertificadoInfo = m_CertificateBAL.GetCertificadoActivo(Now)
                    If m_CertificadoInfo Is Nothing Then
                        Throw New Exception("No se fue posible cargar el Certificado.")
                    End If

                    gGeneralConfig = m_GeneralConfigBAL.LoadGeneralConfiguracion
                    If gGeneralConfig Is Nothing Then
                        Throw New Exception("No se fue posible cargar la configuración general.")
                    End If

                    Dim CompaniaBAL As New CLS_CompaniaBAL
                    Dim CompaniaInfo = CompaniaBAL.GetCompaniaInfo()
                    If CompaniaInfo Is Nothing Then
                        Throw New Exception("No fue posible cargar la configuración de la compañia. Verifique que este configurado.")
                    End If

                    Dim ConfigBAL As New CLS_ConfiguracionPacBAL
                    Dim ConfigInfo = ConfigBAL.GetConfiguracionPAC

                    Tran = New LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
                    Dim SerieFolioBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}
                    ' The series is read once, so every returned status gets this same series and
                    ' next folio in its detail entry.
                    Dim SerieFolioInfo As CLS_SerieInfo = SerieFolioBAL.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, Tran, False)
                    If SerieFolioInfo Is Nothing Then
                        Throw New Exception($"No se encontró la serie {SeriesDefault.RecibidasCancelacion}.")
                    End If

                    Dim FolioControlBAL As New CLS_FoliosControlBAL With {.ConnectionString = ConnectionString}
                    Dim FolioControlInfo As New CLS_FoliosControlInfo
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDVersion33 Then
                        FolioControlInfo = FolioControlBAL.GetFoliosControl(Tran)
                        If FolioControlInfo Is Nothing OrElse FolioControlInfo.FolioConsumidos > FolioControlInfo.FoliosComprados Then
                            Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar.", SeriesDefault.RecibidasConsultasCancelacion))
                        End If
                    End If

                    Dim Handler As New CFDLib.Bussines.FacturaHandler
                    Dim CfdiStatusList As List(Of CfdiStatusInfo)
                    Select Case gGeneralConfig.PSECFDIconsultas
                        Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SIPRED
                            ' Both branches make the same call, so every PSECFDIconsultas value
                            ' sends the rejection through this one method.
                            CfdiStatusList = Handler.InvoiceOneRechazaCancelacion(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, CompaniaInfo.Rfc, {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                        Case Else
                            CfdiStatusList = Handler.InvoiceOneRechazaCancelacion(gGeneralConfig.CFDIEnProduccion, ConfigInfo.Usuario, ConfigInfo.Password, CompaniaInfo.Rfc, {UUID}, m_CertificadoInfo.PfxFile, m_CertificadoInfo.PfxPassword)
                    End Select

                    Tran.CommitTransaction()
                    Tran.Dispose()
                    Tran = Nothing

                    If CfdiStatusList IsNot Nothing Then
                        Dim ReceivedCFDDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO
                        Dim tmpBook As New CLS_Book
                        Dim IsRecepcionPagosInstalled As Boolean = tmpBook.ChkifBookExists("eFact_ReceivedCFD")

                        For Each CfdiStatus As CfdiStatusInfo In CfdiStatusList
                            Dim EstatusCancelacion As String
                            EstatusCancelacion = LORVAVEX.EVRERA.Funciones.RemoveSpecialCharacters(CfdiStatus.EstatusCancelacion.Trim.Replace(" ", "_")).ToUpper

                            Dim IsCancelledbySAT As Boolean = False
                            Dim tmpCancelacionInfo As CLS_FacturasCancelacion_Info = m_CancelacionBAL.GetCancelacionInfo(CfdiStatus.UUID)

                            ' RECHAZO is matched after the same normalization as in
                            ' AceptarCancelacion; any text other than RECHAZO and PLAZO_VENCIDO
                            ' leaves the record's status as it was.
                            If EstatusCancelacion = "RECHAZO" Then
                                tmpCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                                tmpCancelacionInfo.MotivoCancelacion = Motivo
                            ElseIf EstatusCancelacion = "PLAZO_VENCIDO" Then
                                IsCancelledbySAT = True
                                tmpCancelacionInfo.FechaCancelacion = CfdiStatus.Fecha
                                tmpCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                                tmpCancelacionInfo.MotivoCancelacion = Motivo
                            End If
                            Dim DetailInfo As New CLS_FacturasCancelacion_Info.DetailsInfo
                            With DetailInfo
                                .FechaConsulta_ = CfdiStatus.Fecha
                                .Usuario_ = gUsuario.Login
                                .UUID_ = tmpCancelacionInfo.UUID
                                .FolioSerie_ = SerieFolioInfo.Serie
                                .FolioNumber_ = SerieFolioInfo.NextFolio
                                .PSECFDI_ = CLS_GeneralConfigInfo.ePSECFDI.SIPRED
                            End With

                            If tmpCancelacionInfo.Details Is Nothing Then tmpCancelacionInfo.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            tmpCancelacionInfo.Details.Add(DetailInfo)

                            ' The record is saved for every returned status, including ones that
                            ' matched neither branch.
                            m_FacturasCancelacionBAL.Save(tmpCancelacionInfo)

                            If IsCancelledbySAT Then
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                    Dim tmpComprobanteInfo As New CLS_ComprobanteInfo With {.UUID = CfdiStatus.UUID, .AcuseCancelado = CfdiStatus.AcuseXml, .CancelledOnSAT = CfdiStatus.Fecha}
                                    CancelarEnGuardata(tmpComprobanteInfo, gGeneralConfig.IdGuardataProject, False)
                                End If

                                If IsRecepcionPagosInstalled Then
                                    Dim ComprobanteInfo As CLS_ComprobanteInfo = ReceivedCFDDAO.GetComprobante(CfdiStatus.UUID)

                                    If ComprobanteInfo IsNot Nothing Then
                                        Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                                        Dim TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

                                        'Cancelar en RP
                                        m_ComprobanteBAL.CancelaComprobante(ComprobanteInfo, TipoComprobanteInfo.TipoOperacion = TipoOperacion.Pago)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    If Tran IsNot Nothing Then Tran.RollBackTransaction()
                    Throw New Exception($"RechazarCancelacion: {ex.Message}")
                End Try
            Finally
                If Tran IsNot Nothing Then Tran.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' This fills in invoice data on pending-reply records that have no emisor. It prefers the
        ''' Guardata project's gMaestra row and falls back to the received-invoice book. A gMaestra
        ''' match sets all four local ids to 0, while the fallback copies them from the received
        ''' comprobante. Records found in neither source are left unchanged, and any exception ends
        ''' the whole pass.
        ''' </summary>
        Public Sub AutoCompletarInformacionComprobantes()
            Try
                Dim ListInfo = m_FacturasCancelacionBAL.GetCancelacionesPorResponderSinEmisor()

                If ListInfo IsNot Nothing AndAlso ListInfo.Count > 0 Then
                    Dim ReceivedCFDDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO
                    ' This reads gGeneralConfig as it stands, so the configuration must already be
                    ' loaded, for example by the constructor.
                    Dim GuardataConnectionString = GetProjectConnectionString(gGeneralConfig.IdGuardataProject)
                    Dim gMaestraBAL As New Satelites.Facturak.Business.CLS_gMaestraBAL With {.ConnectionString = GuardataConnectionString}

                    Dim ClientBook As New CLS_Book
                    ' The received-invoice book is checked on the default connection before
                    ' ConnectionString is switched, and the gMaestra check then runs against the
                    ' project connection; swapping these lines checks the wrong database.
                    Dim IsRecepcionPagosInstalled As Boolean = ClientBook.ChkifBookExists("eFact_ReceivedCFD")
                    ClientBook.ConnectionString = GuardataConnectionString
                    Dim IsGuardataInstalled As Boolean = ClientBook.ChkifBookExists("gMaestra")

                    For Each CancelacionInfo In ListInfo
                        If IsGuardataInstalled Then
                            Dim gMaestraInfo As Satelites.Facturak.Entity.CLS_gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(CancelacionInfo.UUID, GuardataConnectionString)

                            If gMaestraInfo IsNot Nothing Then
                                With CancelacionInfo
                                    ' This keeps the first letter of the type name in uppercase,
                                    ' so a type named Ingreso is stored as "I". An empty name
                                    ' makes Substring throw, which ends the pass through the outer
                                    ' Catch.
                                    .TipoComprobante = gMaestraInfo.TipoComprobante.ToString.Substring(0, 1).ToUpper
                                    .FechaEmision = gMaestraInfo.FechaFacturacion
                                    .RFCEmisor = gMaestraInfo.RFCEmisor
                                    .RFCReceptor = gMaestraInfo.RFCReceptor
                                    .FolioNumber = gMaestraInfo.Folio
                                    .FolioSerie = gMaestraInfo.Serie
                                    .Total = gMaestraInfo.Total
                                    .ComprobanteId = 0
                                    .ComprobanteBookId = 0
                                    .OperacionId = 0
                                    .OperacionBookId = 0
                                End With

                                m_FacturasCancelacionBAL.Save(CancelacionInfo)
                                ' Continue For skips the received-invoice fallback once the
                                ' Guardata data has been saved.
                                Continue For
                            End If
                        End If

                        If IsRecepcionPagosInstalled Then
                            Dim ComprobanteInfo As CLS_ComprobanteInfo = ReceivedCFDDAO.GetComprobante(CancelacionInfo.UUID)

                            If ComprobanteInfo IsNot Nothing Then
                                With CancelacionInfo
                                    ' The operation type is mapped to TypeCFD and the first letter
                                    ' of its name is kept, so Egreso gives "E"; unlike the
                                    ' gMaestra branch, no uppercasing is applied.
                                    .TipoComprobante = CType(m_ComprobanteDAO.GetCFDTypeByOperType(ComprobanteInfo.OperationType), TypeCFD).ToString.Substring(0, 1)
                                    .FechaEmision = ComprobanteInfo.InvoiceDate
                                    .RFCEmisor = ComprobanteInfo.EmisorRFC
                                    .RFCReceptor = ComprobanteInfo.ReceptorRfc
                                    .FolioNumber = ComprobanteInfo.FolioNumber
                                    .FolioSerie = ComprobanteInfo.FolioSeries
                                    .Total = Convert.ToDouble(ComprobanteInfo.Total)
                                    .ComprobanteId = ComprobanteInfo.Id
                                    .ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                                    .OperacionId = ComprobanteInfo.OperationId
                                    .OperacionBookId = ComprobanteInfo.OperationBookId
                                End With
                                m_FacturasCancelacionBAL.Save(CancelacionInfo)
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw New Exception($"AutoCompletarInformacionComprobantes: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' This cancels a UUID in the Guardata project through the late-bound Interface2Guardata.
        ''' It returns without touching the ByRef flags when that object is Nothing or of another
        ''' type, or when the UUID is empty. A non-Nothing alert from GetSatelliteAlert aborts
        ''' first. StartCancelacion returns a Hashtable: any entry means failure and the entry for
        ''' this UUID is thrown, while an empty or Nothing table sets both flags True.
        ''' </summary>
        Public Sub CancelarEnGuardata(UUID As String, IdGuardataProject As Integer, ByRef IsInGuardata As Boolean, ByRef IsCancelledInGuardata As Boolean)
            Try
                If Interface2Guardata IsNot Nothing Then
                    ' The match is on the exact type name, so an object of any other class name,
                    ' including a derived one, is ignored without an error.
                    If Interface2Guardata.GetType.Name = "CLS_Interface2Guardata" Then
                        Dim GuardataConnectionString = GetProjectConnectionString(IdGuardataProject)
                        Dim Alert = GetSatelliteAlert(GuardataConnectionString, "Guardata")
                        If Alert IsNot Nothing Then Throw New Exception(Alert)

                        If Not String.IsNullOrEmpty(UUID) Then
                            Try
                                Dim IdGrupo As Integer = 0
                                Dim Cancel_OK As Hashtable = Interface2Guardata.StartCancelacion(UUID, GuardataConnectionString, Nothing, "Clientes", IdGrupo)

                                If Cancel_OK IsNot Nothing AndAlso Cancel_OK.Keys.Count > 0 Then
                                    Throw New Exception(CType(Cancel_OK.Item(UUID), String))
                                Else
                                    IsInGuardata = True
                                    IsCancelledInGuardata = True
                                End If
                            Catch ex As Exception
                                Throw New Exception(ex.Message)
                            End Try
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw New Exception($"CancelarEnGuardata: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' This marks the gMaestra row for the UUID as cancelled and stores the acknowledgement. It
        ''' sets IsCancelledInGuardata from whether Save returned above 0, then writes the
        ''' status-change date from CancelledOnSAT. When no row with a positive ID exists, both
        ''' Guardata flags are set False. With ThrowException False, every error, alerts included,
        ''' is dropped silently.
        ''' </summary>
        Public Shared Sub CancelarEnGuardata(ByRef ComprobanteInfo As CLS_ComprobanteInfo, IdGuardataProject As Integer, Optional ThrowException As Boolean = True)
            Try
                Dim GuardataConnectionString = GetProjectConnectionString(IdGuardataProject)
                Dim Alert = GetSatelliteAlert(GuardataConnectionString, "Guardata")
                If Alert IsNot Nothing Then Throw New Exception(Alert)

                Dim gMaestraBAL As New Satelites.Facturak.Business.CLS_gMaestraBAL With {.ConnectionString = GuardataConnectionString}
                Dim gMaestraInfo As Satelites.Facturak.Entity.CLS_gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID)

                If gMaestraInfo IsNot Nothing AndAlso gMaestraInfo.ID > 0 Then
                    gMaestraInfo.Cancelado = True
                    gMaestraInfo.Informacion = "Cancelado"
                    gMaestraInfo.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                    ComprobanteInfo.IsCancelledInGuardata = gMaestraBAL.Save(gMaestraInfo, Nothing, Nothing) > 0
                    ' The date is written by a separate call after Save, so a failure there leaves
                    ' the row cancelled with its earlier status-change date.
                    gMaestraInfo.FechaCambioEstatus = ComprobanteInfo.CancelledOnSAT
                    gMaestraBAL.ActualizarFechaCambioEstatus(gMaestraInfo)
                Else
                    ComprobanteInfo.IsInGuardata = False
                    ComprobanteInfo.IsCancelledInGuardata = False
                End If
            Catch ex As Exception
                If ThrowException Then
                    Throw New Exception($"CancelarEnGuardata: {ex.Message}")
                End If
            End Try
        End Sub

        ''' <summary>
        ''' This posts the accounting reversal for a cancelled invoice identified by series and
        ''' folio. Nothing is posted unless the folio resolves to an operation number other than
        ''' empty or "0". With process id 0, the built-in helper handles Ingreso and Egreso. With
        ''' the DorlaTix process, only Ingreso is posted. Every other case returns an empty string,
        ''' and the returned text is a message for the caller's log.
        ''' </summary>
        Public Function ContabilizarCancelacion(FolioSerie As String, FolioNumber As String) As String
            Try
                Dim OperacionNumber As String = Nothing
                Dim SerieInfo = m_SerieBAL.GetSeriesBySerie(FolioSerie)

                OperacionNumber = m_OperacionBAL.GetOperacionByFolioNumber(SerieInfo, FolioNumber)

                If Not String.IsNullOrWhiteSpace(OperacionNumber) AndAlso OperacionNumber <> "0" Then
                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                    ' gGeneralConfig is read as loaded; a value of 0 selects the built-in helper,
                    ' and any other value selects the client-specific process below.
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                        Dim CxCresult As String = String.Empty
                        If TipoComprobanteInfo IsNot Nothing Then
                            Select Case TipoComprobanteInfo.TipoCfd
                                Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.TypeCFD.Ingreso
                                    CxCresult = m_CxC_ContabilizaFacturakBAL.ContabilizaFacturaCancelacion(FolioNumber, SerieInfo.BookId)
                                    Return $"CxC Contabilización Cancelación Factura: {CxCresult}"
                                Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.TypeCFD.Egreso
                                    CxCresult = m_CxC_ContabilizaFacturakBAL.ContabilizaNotaCancelacion(FolioNumber, SerieInfo.BookId)
                                    Return $"CxC Contabilización Cancelación Nota: {CxCresult}"
                            End Select
                        End If
                    Else 'Contabilizaciones de clientes
                        Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                            Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.Facturak 'Este no tiene proceso.
                            ' DorlaTix posts the invoice cancellation for Ingreso.
                            Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCxCProcesoDeContabilizacion.DorlaTix
                                Dim DorlaTixCxCproc As New SinfCore.BusinessLayer.CLS_ContabilizaFacturak_DorlaTixBAL
                                Dim CxCresult As String = String.Empty
                                If TipoComprobanteInfo IsNot Nothing Then
                                    Select Case TipoComprobanteInfo.TipoCfd
                                        Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.TypeCFD.Ingreso
                                            CxCresult = DorlaTixCxCproc.ContabilizaFacturaCancelacion(FolioNumber, SerieInfo.BookId)
                                            Return $"CxC Contabilización Cancelación Factura: {CxCresult}"
                                        Case LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.TypeCFD.Egreso

                                    End Select
                                End If
                        End Select
                    End If
                End If

                Return String.Empty
            Catch ex As Exception
                Throw New Exception($"ContabilizarCancelacion: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' This returns Nothing, not a message, for a Nothing comprobante or an Id of 0 or less,
        ''' and callers treat that as nothing to report. Otherwise it mails only when AcuseCancelado
        ''' has text. It reads SendByMailSelector's integer result: above 0 is reported as sent, and
        ''' 0 or less as finished with errors.
        ''' </summary>
        Public Function EnviarAcuse(ComprobanteInfo As CLS_ComprobanteInfo) As String
            Try
                If ComprobanteInfo IsNot Nothing Then
                    If ComprobanteInfo.Id > 0 Then
                        ' In VB, a Nothing string compares equal to "", so a missing
                        ' acknowledgement and an empty one both lead to the not-found message.
                        If If(IsDBNull(ComprobanteInfo.AcuseCancelado), "", ComprobanteInfo.AcuseCancelado) <> "" Then
                            Dim Result As Integer = InvoiceFunctions.SendByMailSelector(ComprobanteInfo)

                            If Result > 0 Then
                                Return "El acuse de cancelación se envió correctamente."
                            Else
                                Return "El proceso de envío del acuse de cancelación finalizó con errores."
                            End If
                        Else
                            Return "No se encontró el acuse de cancelación."
                        End If
                    End If
                End If

                Return Nothing
            Catch ex As Exception
                Throw New Exception($"EnviarAcuse: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' This mails the run's messages to every valid administrator address, using the
        ''' ConsultaCancelacionFacturas template body unchanged and attaching the messages as a text
        ''' file. It throws, prefixed with the method name, when Mensajes is empty, the system or
        ''' SMTP configuration is incomplete, no address validates, or the template is missing;
        ''' otherwise it returns True.
        ''' </summary>
        Public Function NotificarAdministrador(Mensajes As List(Of String)) As Boolean
            Try

                If Mensajes Is Nothing OrElse Not Mensajes.Count > 0 Then
                    Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")
                End If

                Dim ConfigDAO = New CLS_CONFIG99
                Dim ConfigInfo = ConfigDAO.GetConfig

                If ConfigInfo Is Nothing Then
                    Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
                End If

                ' All four SMTP settings must be present; a port of 0 or below counts as missing.
                If String.IsNullOrWhiteSpace(ConfigInfo.SmtpServer) OrElse ConfigInfo.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(ConfigInfo.SmtpLogin) OrElse String.IsNullOrWhiteSpace(ConfigInfo.SmtpPass) Then
                    Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")
                End If

                Dim DestinatarioList = New List(Of String)
                ' The address list is split on ";" with empty pieces dropped, and each piece is
                ' kept only if IsValidEmailAddress accepts it. For example, "first;;second" yields
                ' two candidates.
                For Each tmpMail As String In ConfigInfo.AdministratorEmail.Split({";"}, StringSplitOptions.RemoveEmptyEntries)
                    If Not String.IsNullOrWhiteSpace(tmpMail) AndAlso CLS_Email.IsValidEmailAddress(tmpMail) Then DestinatarioList.Add(tmpMail)
                Next

                If Not DestinatarioList.Count > 0 Then
                    Throw New Exception("No se ha configurado correctamente el correo del Administrador del sistema. Verifique su configuración [F5].")
                End If

                Dim TemplateBAL = New CLS_EmailTemplate
                Dim TemplateInfo = TemplateBAL.GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)

                If TemplateInfo Is Nothing Then
                    Throw New Exception($"No se encontró la plantilla de correo: {EmailTemplateNames.ConsultaCancelacionFacturas}")
                End If

                Dim ResultText As String = String.Empty
                For Each Mensaje As String In Mensajes
                    ' The messages are joined with newlines. A blank message adds nothing, but the
                    ' separator is still added after earlier text, so the messages "A", blank, "B"
                    ' give "A", an empty line, then "B".
                    If Not String.IsNullOrWhiteSpace(ResultText) Then ResultText += vbNewLine
                    If Not String.IsNullOrWhiteSpace(Mensaje) Then ResultText += Mensaje
                Next

                Dim FilesList As New List(Of String)
                If Not String.IsNullOrWhiteSpace(ResultText) Then
                    ' The file has a fixed name under eFactTMP in the current working directory,
                    ' so each run replaces the previous result file. Its first line is the current
                    ' date in long date format.
                    Dim ResultFile As String = IO.Path.Combine(System.Environment.CurrentDirectory, "eFactTMP")
                    If Not IO.Directory.Exists(ResultFile) Then IO.Directory.CreateDirectory(ResultFile)
                    ResultFile = IO.Path.Combine(ResultFile, "ResultadoCancelacion.txt")

                    ResultText = $"{Now.ToString("D")}{vbNewLine}{ResultText}"
                    IO.File.WriteAllText(ResultFile, ResultText)
                    FilesList.Add(ResultFile)
                End If

                'Enviar correo...
                CLS_Email.SendEmailMessage(ConfigInfo.SmtpServer, ConfigInfo.SmtpPort, ConfigInfo.SmtpLogin, ConfigInfo.SmtpPass, TemplateInfo.EmailSender,
                                           TemplateInfo.DisplayName, DestinatarioList, TemplateInfo.Subject, TemplateInfo.Body,
                                           False, True, FilesList, ConfigInfo.SmtpSSL)

                Return True
            Catch ex As Exception
                Throw New Exception($"NotificarAdministrador: {ex.Message}")
            End Try
        End Function

        Public Function NotificarRespuestaAProveedor(CancelacionInfo As CLS_FacturasCancelacion_Info, IsDecline As Boolean, Comments As String) As Boolean
            Try

                If CancelacionInfo Is Nothing Then
                    Throw New Exception("No se ha recibido el resultado de la ejecución del proceso.")
                End If

                Dim ConfigDAO = New CLS_CONFIG99
                Dim ConfigInfo = ConfigDAO.GetConfig

                If ConfigInfo Is Nothing Then
                    Throw New Exception("No se ha cargado correctamente la configuración del sistema. Verifique su configuración [F5].")
                End If

                If String.IsNullOrWhiteSpace(ConfigInfo.SmtpServer) OrElse ConfigInfo.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(ConfigInfo.SmtpLogin) OrElse String.IsNullOrWhiteSpace(ConfigInfo.SmtpPass) Then
                    Throw New Exception("No se ha configurado correctamente el protocolo para el envío de correos (SMTP). Verifique su configuración [F5].")
                End If

                Dim DestinatarioList = New List(Of String)
                For Each tmpMail As String In CancelacionInfo.EmailEmisor.Split({";"}, StringSplitOptions.RemoveEmptyEntries)
                    If Not String.IsNullOrWhiteSpace(tmpMail) AndAlso CLS_Email.IsValidEmailAddress(tmpMail) Then DestinatarioList.Add(tmpMail)
                Next

                If Not DestinatarioList.Count > 0 Then
                    Throw New Exception("No se ha recibido el correo del proveedor.")
                End If

                Dim TemplateBAL = New CLS_EmailTemplate
                Dim TemplateInfo = TemplateBAL.GetEmailTemplate(If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor))

                If TemplateInfo Is Nothing Then
                    Throw New Exception($"No se encontró la plantilla de correo: {If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor)}")
                End If

                ' String.Replace is literal and case-sensitive, so these tokens must match the
                ' ones written by VerifyMailTemplate exactly; a token the template lacks is left
                ' untouched.
                TemplateInfo.Body = TemplateInfo.Body.Replace("@UUID", CancelacionInfo.UUID)
                TemplateInfo.Body = TemplateInfo.Body.Replace("@RFCEMISOR", CancelacionInfo.RFCEmisor)
                TemplateInfo.Body = TemplateInfo.Body.Replace("@RFCRECEPTOR", CancelacionInfo.RFCReceptor)
                TemplateInfo.Body = TemplateInfo.Body.Replace("@FECHAEMISION", CancelacionInfo.FechaEmision)
                ' Format C uses the current culture's currency pattern, so a Total of 1234.5 is
                ' shown with the culture's symbol, group separator and two decimals.
                TemplateInfo.Body = TemplateInfo.Body.Replace("@TOTAL", CancelacionInfo.Total.ToString("C"))
                TemplateInfo.Body = TemplateInfo.Body.Replace("@FECHACANCELACION", CancelacionInfo.FechaCancelacion)
                TemplateInfo.Body = TemplateInfo.Body.Replace("@COMENTARIOS", Comments)

                TemplateInfo.Subject = TemplateInfo.Subject.Replace("@RFCRECEPTOR", CancelacionInfo.RFCReceptor)

                'Enviar correo...
                CLS_Email.SendEmailMessage(ConfigInfo.SmtpServer, ConfigInfo.SmtpPort, ConfigInfo.SmtpLogin, ConfigInfo.SmtpPass, TemplateInfo.EmailSender,
                                           TemplateInfo.DisplayName, DestinatarioList, TemplateInfo.Subject, TemplateInfo.Body,
                                           False, True, Nothing, ConfigInfo.SmtpSSL)

                Return True
            Catch ex As Exception
                Throw New Exception($"NotificarAdministrador: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Each of the four templates is created only when GetEmailTemplate finds none under its
        ''' name, so this method never changes an existing template. The acceptance and rejection
        ''' bodies carry the @ placeholders that NotificarRespuestaAProveedor replaces. The other
        ''' two bodies contain no placeholders and are sent as stored.
        ''' </summary>
        Public Shared Sub VerifyMailTemplate()
            Try
                Dim TemplateBAL = New CLS_EmailTemplate
                Dim TemplateInfo = TemplateBAL.GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)

                If TemplateInfo Is Nothing Then
                    TemplateInfo = New CLS_EmailTemplateInfo
                    With TemplateInfo
                        .Name = EmailTemplateNames.ConsultaCancelacionFacturas
                        .EmailSender = "facturas@remitente.example"
                        .DisplayName = "FACTURAK"
                        .Subject = "Consulta Cancelación Facturas"
                        .Body = "<P><FONT face=Arial>El proceso autómatico para consultar los comprobantes que están en proceso de cancelación se ha ejecutado. El resultado lo puede ver en el archivo adjunto.</FONT></P>"
                    End With

                    TemplateBAL.Save(TemplateInfo)
                End If

                TemplateInfo = TemplateBAL.GetEmailTemplate(EmailTemplateNames.SolicitudCancelacionFacturas)

                If TemplateInfo Is Nothing Then
                    TemplateInfo = New CLS_EmailTemplateInfo
                    With TemplateInfo
                        .Name = EmailTemplateNames.SolicitudCancelacionFacturas
                        .EmailSender = "facturas@remitente.example"
                        .DisplayName = "Cancelación de factura"
                        .Subject = "Solicitud de cancelación"
                        .Body = "<FONT face=Arial>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>" &
                                "Estimado cliente:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>" &
                                "Se le notifica que la factura que se&nbsp;incluye en este correo se encuentra en proceso de cancelación, por lo que se requiere su pronta respuesta.</SPAN></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>" &
                                "Favor de revisar su buzón tributario para proceder a tomar una acción sobre esta petición.</SPAN></FONT></P>"
                    End With

                    TemplateBAL.Save(TemplateInfo)
                End If

                TemplateInfo = TemplateBAL.GetEmailTemplate(EmailTemplateNames.AceptarCancelacionDeProveedor)

                If TemplateInfo Is Nothing Then
                    TemplateInfo = New CLS_EmailTemplateInfo
                    With TemplateInfo
                        .Name = EmailTemplateNames.AceptarCancelacionDeProveedor
                        .EmailSender = "facturas@remitente.example"
                        .DisplayName = "Cancelación Acepatada"
                        .Subject = "Aceptación de Cancelación de Factura [@RFCRECEPTOR]"
                        Dim tmptext = "<FONT face=Arial>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>" &
                                    "Estimado proveedor:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>" &
                                    "Se le notifica que ya fue ACEPTADA la cancelación de la factura que se incluye en este correo.</SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Folio Fiscal:    @UUID          </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Emisor:      @RFCEMISOR     </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Receptor:    @RFCRECEPTOR   </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Emisión:   @FECHAEMISION  </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Total:           @TOTAL         </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Aceptación:@FECHACANCELACION    </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Comentarios:     @COMENTARIOS    </SPAN></P>"
                        tmptext += "<BR><BR><P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Puede revisar su buzón tributario para confirmar esta información.</SPAN></FONT></P>"
                        .Body = tmptext
                    End With

                    TemplateBAL.Save(TemplateInfo)
                End If

                TemplateInfo = TemplateBAL.GetEmailTemplate(EmailTemplateNames.RechazarCancelacionDeProveedor)

                If TemplateInfo Is Nothing Then
                    TemplateInfo = New CLS_EmailTemplateInfo

                    With TemplateInfo
                        .Name = EmailTemplateNames.RechazarCancelacionDeProveedor
                        .EmailSender = "facturas@remitente.example"
                        .DisplayName = "Cancelación Rechazada"
                        .Subject = "Rechazo de Cancelación de Factura [@RFCRECEPTOR]"
                        Dim tmptext = "<FONT face=Arial>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>" &
                                    "Estimado proveedor:</SPAN><?xml:namespace prefix = ""o"" ns = ""urn:schemas-microsoft-com:office:office"" /><o:p></o:p></P>  <P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>" &
                                    "Se le notifica que fue RECHAZADA la cancelación de la factura que se incluye en este correo.</SPAN></P> "
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Folio Fiscal:    @UUID          </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Emisor:      @RFCEMISOR     </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>RFC Receptor:    @RFCRECEPTOR   </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Emisión:   @FECHAEMISION  </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Total:           @TOTAL         </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Fecha Rechazo:   @FECHACANCELACION    </SPAN></P>"
                        tmptext += "<P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Comentarios:     @COMENTARIOS    </SPAN></P>"
                        tmptext += "<BR><BR><P><SPAN style='FONT-FAMILY: ""Arial"",sans-serif'>Puede revisar su buzón tributario para confirmar esta información.</SPAN></FONT></P>"
                        .Body = tmptext
                    End With

                    TemplateBAL.Save(TemplateInfo)
                End If
            Catch ex As Exception
                Throw New Exception($"VerifyMailTemplate: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' This ensures the CANC and CONS series exist for issued invoices, tied to the first
        ''' document type found for that direction. For each series it looks up the operation book
        ''' eFact_S&lt;series&gt;09. When the book is missing, it saves an inactive series with one
        ''' folio range from 1 to 1000000; when it exists, it only runs CheckFields on that book.
        ''' With no issued document types nothing is created, and True is still returned.
        ''' </summary>
        Public Shared Function VerifySeriesCancelacionEmitidas() As Boolean
            Try
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas}
                Dim TipoComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_TipoComprobanteDAO
                Dim TipoComprobanteInfoList = TipoComprobanteBAL.FindBy(TipoComprobanteInfo)

                If TipoComprobanteInfoList IsNot Nothing AndAlso TipoComprobanteInfoList.Count > 0 Then
                    TipoComprobanteInfo = TipoComprobanteInfoList(0)

                    Dim SerieBAL As New CLS_SerieBAL
                    Dim SerieInfo As New CLS_SerieInfo
                    With SerieInfo
                        .Rfc = String.Empty
                        .Serie = SeriesDefault.Cancelacion
                        .ApprovalNumber = 1234
                        .ApprovalYear = Now.Year
                        .FirstFolio = 1
                        .LastFolio = 1000000
                        .SerialKey = "ABCDxVwzy1"
                        .Active = False
                        .OperationType = TipoComprobanteInfo.Id
                    End With

                    Dim tmpFolios As New CLS_FoliosInfo
                    With tmpFolios
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCDxVwzy1"
                    End With
                    SerieInfo.Folios.Add(tmpFolios)

                    ' Series CANC gives the book name eFact_SCANC09, and its id from GetId decides
                    ' between creating the series and checking the book's fields.
                    Dim OperBookName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim BookBAL As New CLS_Book
                    Dim OB As Integer = BookBAL.GetId(OperBookName)

                    If OB <= 0 Then
                        SerieBAL.Save(SerieInfo, 1)
                    Else
                        Dim OperacionBAL As New CLS_OperacionDAO
                        OperacionBAL.CheckFields(OperBookName)
                    End If
                End If

                ' The lookup is repeated with the same filter, so the second series gets the same
                ' first document type as the first.
                TipoComprobanteInfo = New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas}
                TipoComprobanteInfoList = TipoComprobanteBAL.FindBy(TipoComprobanteInfo)

                If TipoComprobanteInfoList IsNot Nothing AndAlso TipoComprobanteInfoList.Count > 0 Then
                    TipoComprobanteInfo = TipoComprobanteInfoList(0)

                    Dim SerieBAL As New CLS_SerieBAL
                    Dim SerieInfo As New CLS_SerieInfo
                    With SerieInfo
                        .Rfc = String.Empty
                        .Serie = SeriesDefault.ConsultasCancelacion
                        .ApprovalNumber = 1234
                        .ApprovalYear = Now.Year
                        .FirstFolio = 1
                        .LastFolio = 1000000
                        .SerialKey = "ABCDxVwzy1"
                        .Active = False
                        .OperationType = TipoComprobanteInfo.Id
                    End With

                    Dim tmpFolios As New CLS_FoliosInfo
                    With tmpFolios
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCDxVwzy1"
                    End With
                    SerieInfo.Folios.Add(tmpFolios)

                    Dim OperBookName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim BookBAL As New CLS_Book
                    Dim OB As Integer = BookBAL.GetId(OperBookName)

                    If OB <= 0 Then
                        SerieBAL.Save(SerieInfo, 1)
                    Else
                        Dim OperacionBAL As New CLS_OperacionDAO
                        OperacionBAL.CheckFields(OperBookName)
                    End If
                End If
                Return True
            Catch ex As Exception
                Throw New Exception($"VerifySeriesCancelacionEmitidas: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' This follows the same steps as the issued-invoice version, for received invoices: it
        ''' creates or checks CANCREC and CONSREC. Their operation books are eFact_SCANCREC09 and
        ''' eFact_SCONSREC09. AceptarCancelacion, RechazarCancelacion and
        ''' ConsultarRespuestasPendientesAProveedores throw until these series exist.
        ''' </summary>
        Public Shared Function VerifySeriesCancelacionRecibidas() As Boolean
            Try
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas}
                Dim TipoComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_TipoComprobanteDAO
                Dim TipoComprobanteInfoList = TipoComprobanteBAL.FindBy(TipoComprobanteInfo)

                If TipoComprobanteInfoList IsNot Nothing AndAlso TipoComprobanteInfoList.Count > 0 Then
                    TipoComprobanteInfo = TipoComprobanteInfoList(0)

                    Dim SerieBAL As New CLS_SerieBAL
                    Dim SerieInfo As New CLS_SerieInfo
                    With SerieInfo
                        .Rfc = String.Empty
                        .Serie = SeriesDefault.RecibidasCancelacion
                        .ApprovalNumber = 1234
                        .ApprovalYear = Now.Year
                        .FirstFolio = 1
                        .LastFolio = 1000000
                        .SerialKey = "ABCDxVwzy1"
                        .Active = False
                        .OperationType = TipoComprobanteInfo.Id
                    End With

                    Dim tmpFolios As New CLS_FoliosInfo
                    With tmpFolios
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCDxVwzy1"
                    End With
                    SerieInfo.Folios.Add(tmpFolios)

                    Dim OperBookName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim BookBAL As New CLS_Book
                    Dim OB As Integer = BookBAL.GetId(OperBookName)

                    If OB <= 0 Then
                        SerieBAL.Save(SerieInfo, 1)
                    Else
                        Dim OperacionBAL As New CLS_OperacionDAO
                        OperacionBAL.CheckFields(OperBookName)
                    End If
                End If

                ' This is again the first received-invoice document type, so CONSREC is attached
                ' to the same type as CANCREC.
                TipoComprobanteInfo = New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas}
                TipoComprobanteInfoList = TipoComprobanteBAL.FindBy(TipoComprobanteInfo)

                If TipoComprobanteInfoList IsNot Nothing AndAlso TipoComprobanteInfoList.Count > 0 Then
                    TipoComprobanteInfo = TipoComprobanteInfoList(0)

                    Dim SerieBAL As New CLS_SerieBAL
                    Dim SerieInfo As New CLS_SerieInfo
                    With SerieInfo
                        .Rfc = String.Empty
                        .Serie = SeriesDefault.RecibidasConsultasCancelacion
                        .ApprovalNumber = 1234
                        .ApprovalYear = Now.Year
                        .FirstFolio = 1
                        .LastFolio = 1000000
                        .SerialKey = "ABCDxVwzy1"
                        .Active = False
                        .OperationType = TipoComprobanteInfo.Id
                    End With

                    Dim tmpFolios As New CLS_FoliosInfo
                    With tmpFolios
                        .ApprovalNumber = SerieInfo.ApprovalNumber
                        .ApprovalYear = SerieInfo.ApprovalYear
                        .FirstFolio = SerieInfo.FirstFolio
                        .LastFolio = SerieInfo.LastFolio
                        .SerialKey = "ABCDxVwzy1"
                    End With
                    SerieInfo.Folios.Add(tmpFolios)

                    Dim OperBookName As String = $"eFact_S{SerieInfo.Serie}09"
                    Dim BookBAL As New CLS_Book
                    Dim OB As Integer = BookBAL.GetId(OperBookName)

                    If OB <= 0 Then
                        SerieBAL.Save(SerieInfo, 1)
                    Else
                        Dim OperacionBAL As New CLS_OperacionDAO
                        OperacionBAL.CheckFields(OperBookName)
                    End If
                End If
                Return True
            Catch ex As Exception
                Throw New Exception($"VerifySeriesCancelacionRecibidas: {ex.Message}")
            End Try
        End Function

#End Region

    End Class
End Namespace
