' Tracks the cancellation of CFDI invoices: it decides whether an issued invoice may be cancelled
' and whether its receiver must accept, polls the configured PAC for the outcome of pending
' requests in both directions, and accepts or rejects requests that suppliers send. Each confirmed
' cancellation is pushed into the operation, comprobante, folio-control and project records, and
' mail goes out afterwards. The methods share state: most of them reload gGeneralConfig,
' mCertificadoInfo must be loaded before ObtenerEstatusDeCancelacion queries the PAC, and the
' consult methods fill lLastConsultedUUIDs for NotificarResumenCancelacionAdministrador. Series
' reads run inside a CLS_SqlCommandWithTransaction that each method commits itself and rolls back
' when it fails.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports CFDLib
Imports CFDLib.Bussines
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports ePSECFDI = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI
Imports eCFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion

Namespace BusinessLayer
Public Class CLS_CancelacionCFDI

#Region "Atributos"

    ''' <summary>
    ''' Used only by ContabilizarCancelacion, to find the operation that matches a series and folio
    ''' number.
    ''' </summary>
    Private mOperacionBAL As CLS_OperacionBAL
    ''' <summary>
    ''' Writes the cancelled flags and dates onto the operation record once the client polling loop
    ''' sees an issued invoice cancelled.
    ''' </summary>
    Private mOperacionDAO As CLS_OperacionDAO
    ''' <summary>
    ''' Persists the comprobante's new cancellation status and acknowledgement after each client
    ''' poll. It also maps operation types to CFD types when received-invoice data is completed.
    ''' </summary>
    Private mCFDIDAO As CLS_ComprobanteDAO
    ''' <summary>
    ''' Loads comprobantes by Id and book Id and applies the PAC answer through
    ''' SetComprobanteEstatusCancelacion. It also cancels received comprobantes, and EsCancelable
    ''' uses it to load related documents.
    ''' </summary>
    Private mCFDIBAL As CLS_ComprobanteBAL
    ''' <summary>
    ''' Same BAL type as mFacturasCancelacionBAL. This instance serves the issued-invoice polling
    ''' (selection, status updates and the save in ObtenerEstatusDeCancelacion) and the
    ''' GetCancelacionInfo lookups in the accept and reject methods.
    ''' </summary>
    Private mCancelacionBAL As CLS_FacturasCancelacion_BAL
    ''' <summary>
    ''' Active certificate, set by ConsultarRespuestasPendientesDeClientes, AceptarCancelacion and
    ''' RechazarCancelacion. ObtenerEstatusDeCancelacion reads its password and file bytes in one
    ''' PAC branch, so that method must run after one of these has loaded it.
    ''' </summary>
    Private mCertificadoInfo As CLS_CertificadoInfo
    ''' <summary>
    ''' The only collaborator created by a field initializer. The cancellation and consultation
    ''' series are read and locked through it, and ContabilizarCancelacion looks up series with it.
    ''' </summary>
    Private mSerieBAL As New CLS_SerieBAL
    ''' <summary>
    ''' Supplies the certificate active at the current time. The accept, reject and client polling
    ''' methods each ask for it again rather than reuse an earlier value.
    ''' </summary>
    Private mCertificadoBAL As CLS_CertificadoBAL
    ''' <summary>
    ''' Loads the general configuration into gGeneralConfig. The constructor and most public methods
    ''' call it again, so each run sees the settings current at that moment.
    ''' </summary>
    Private mConfiguracionGeneralBAL As CLS_GeneralConfigBAL
    ''' <summary>
    ''' Returns the company record whose RFC identifies the company in the supplier-side PAC
    ''' request.
    ''' </summary>
    Private mCompaniaBAL As CLS_CompaniaBAL
    ''' <summary>
    ''' Serves the supplier-side flow: registering pending requests,
    ''' AutoCompletarInformacionComprobantes, and the saves in the accept and reject methods.
    ''' </summary>
    Private mFacturasCancelacionBAL As CLS_FacturasCancelacion_BAL
    ''' <summary>
    ''' Late-bound object. CancelarEnGuardata calls CancelaCFDI on it only when its runtime type
    ''' name is CLS_Guardata.
    ''' </summary>
    Private lInterface2Guardata As Object
    ''' <summary>
    ''' Late-bound object on which EnviarAcuse calls SendMail. It has to be assigned before an
    ''' acknowledgement mail is attempted.
    ''' </summary>
    Private lInvoiceFunctions As Object
    ''' <summary>
    ''' Backing field of ConnectionString. It is Nothing until the constructor fills it.
    ''' </summary>
    Private lConnectionString As String
    Private lEnviarUUID As String
    ''' <summary>
    ''' Nothing until a consult method finds or receives UUIDs; it then holds the UUIDs handled in
    ''' the last run.
    ''' </summary>
    Private lLastConsultedUUIDs As List(Of String)

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Holds the component passed to the instance overload of CancelarEnGuardata. While it is
    ''' Nothing, that overload does nothing and reports nothing.
    ''' </summary>
    Public Property Interface2Guardata() As Object
        Get
            Return lInterface2Guardata
        End Get
        Set(value As Object)
            lInterface2Guardata = value
        End Set
    End Property

    ''' <summary>
    ''' Must expose a SendMail method that takes a comprobante and returns a count above zero on
    ''' success, because EnviarAcuse calls it late-bound and judges the result that way.
    ''' </summary>
    Public Property InvoiceFunctions() As Object
        Get
            Return lInvoiceFunctions
        End Get
        Set(value As Object)
            lInvoiceFunctions = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor defaults this to the system connection string. Every
    ''' CLS_SqlCommandWithTransaction, series BAL and folio-control BAL created here uses it, so
    ''' another database must be assigned after construction and before calling the polling, accept
    ''' or reject methods.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return lConnectionString
        End Get
        Set(value As String)
            lConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' AutoCompletarInformacionComprobantes resets it to an empty string; no other method here
    ''' reads or writes it.
    ''' </summary>
    Public Property EnviarUUID As String
        Get
            Return lEnviarUUID
        End Get
        Set(value As String)
            lEnviarUUID = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until ConsultarRespuestasPendientesDeClientes finds records, or until
    ''' ConsultarRespuestasPendientesAProveedores gets a PAC answer. In the supplier flow it holds
    ''' the PAC list after SolicitudesCanceladasVencidas has removed the UUIDs already on file, so
    ''' it lists only newly registered requests. NotificarResumenCancelacionAdministrador picks its
    ''' heading by whether this list has entries.
    ''' </summary>
    Public ReadOnly Property LastConsultedUUIDs() As List(Of String)
        Get
            Return lLastConsultedUUIDs
        End Get
    End Property

#End Region

#Region "Estructuras"

    Public Enum ComercioDigitalEstatusCancelacion
        Cancelado = 0
        EnProceso = 901
        Rechazado = 902
        NoCancelable = 903
    End Enum

    ''' <summary>
    ''' Series codes for the folios stamped on cancellation detail records. Cancelacion and
    ''' ConsultasCancelacion number issued-invoice cancellations and queries; the Recibidas pair
    ''' number the supplier-side ones. VerifySeriesCancelacionEmitidas and
    ''' VerifySeriesCancelacionRecibidas create the series from the same literal texts, so a change
    ''' here must be repeated there.
    ''' </summary>
    Public Structure SeriesDefault
        Public Const Cancelacion As String = "CANC"
        Public Const ConsultasCancelacion As String = "CONS"
        Public Const RecibidasCancelacion As String = "CANCREC"
        Public Const RecibidasConsultasCancelacion As String = "CONSREC"
    End Structure

    ''' <summary>
    ''' Names looked up in the e-mail template book; VerifyMailTemplate creates any that is missing.
    ''' The three PlantillaDeCorreoConDiseño constants hold values that differ from their constant
    ''' names, so search by value when tracing a stored template.
    ''' </summary>
    Public Structure EmailTemplateNames
        Public Const SolicitudCancelacionFacturas As String = "SolicitudCancelacionFacturas"
        Public Const ConsultaCancelacionFacturas As String = "ConsultaCancelacionFacturas"
        Public Const AceptarCancelacionDeProveedor As String = "AceptarCancelacionDeProveedor"
        Public Const RechazarCancelacionDeProveedor As String = "RechazarCancelacionDeProveedor"
        Public Const PlantillaDeCorreoConDiseñoConsulta As String = "PlantillaDeConsultaDeCancelaciones"
        Public Const PlantillaDeCorreoConDiseñoAceptacion As String = "PlantillaDeAceptacionDeCancelaciones"
        Public Const PlantillaDeCorreoConDiseñoRechazo As String = "PlantillaDeRechazoDeCancelaciones"
    End Structure

    ''' <summary>
    ''' Upper-case, underscore-separated status words that GetEnumEstatusCancelacion compares with
    ''' normalised PAC text. Cancelado is also written into the Estatus field of cancellation
    ''' requests once a cancellation is confirmed. Rechazado holds the text RECHAZO, not RECHAZADO.
    ''' </summary>
    Public Structure sEstatusCancelacion
        Public Const Vigente As String = "VIGENTE"
        Public Const Cancelado As String = "CANCELADO"
        Public Const CanceladoSinAceptacion As String = "CANCELADO_SIN_ACEPTACION"
        Public Const CanceladoConAceptacion As String = "CANCELADO_CON_ACEPTACION"
        Public Const PlazoVencido As String = "PLAZO_VENCIDO"
        Public Const EnProceso As String = "EN_PROCESO"
        Public Const Rechazado As String = "RECHAZO"
        Public Const NoCancelable As String = "NO_CANCELABLE"
    End Structure

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Every collaborator field except mSerieBAL starts as Nothing, so in a new instance each If
    ''' test here is true and ConnectionString always takes the system connection string. Loading
    ''' the general configuration here also replaces gGeneralConfig for every other reader of that
    ''' variable, including other instances of this class.
    ''' </summary>
    Public Sub New()
        If String.IsNullOrWhiteSpace(ConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If

        If mConfiguracionGeneralBAL Is Nothing Then
            mConfiguracionGeneralBAL = New CLS_GeneralConfigBAL
        End If
        gGeneralConfig = mConfiguracionGeneralBAL.LoadGeneralConfiguracion

        If mCompaniaBAL Is Nothing Then
            mCompaniaBAL = New CLS_CompaniaBAL
        End If

        If mFacturasCancelacionBAL Is Nothing Then
            mFacturasCancelacionBAL = New CLS_FacturasCancelacion_BAL
        End If

        If mCertificadoBAL Is Nothing Then
            mCertificadoBAL = New CLS_CertificadoBAL
        End If

        If mCFDIBAL Is Nothing Then
            mCFDIBAL = New CLS_ComprobanteBAL
        End If

        If mCFDIDAO Is Nothing Then
            mCFDIDAO = New CLS_ComprobanteDAO
        End If

        If mCancelacionBAL Is Nothing Then
            mCancelacionBAL = New CLS_FacturasCancelacion_BAL()
        End If

        If mOperacionDAO Is Nothing Then
            mOperacionDAO = New CLS_OperacionDAO
        End If

        If mOperacionBAL Is Nothing Then
            mOperacionBAL = New CLS_OperacionBAL
        End If
    End Sub

    ''' <summary>
    ''' Declared without a return type, so it returns Object and callers wrap it in CBool. Five
    ''' statuses count as cancelled, AceptacionCancelacion and PlazoVencido among them; EnProceso,
    ''' SolicitudRechazada, RechazoCancelacion and Ninguno return False.
    ''' </summary>
    Public Shared Function IsCancelled(ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion)
        Try
            If EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado OrElse _
                EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion OrElse _
                EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion OrElse _
                EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion OrElse _
                EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al consultar si el estatus de cancelación de la factura {0} está cancelada...", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Produces the Spanish label used in log messages and in the summary table. Ninguno shows as
    ''' Vigente, and a value with no case, such as a stored integer that matches no member, yields
    ''' an empty string.
    ''' </summary>
    Public Shared Function GetEstatusCancelacion(ByVal EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As String
        Select Case EstatusCancelacion
            Case CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
                Return "Vigente"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
                Return "Cancelado"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
                Return "Cancelado sin aceptación"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
                Return "Cancelado con aceptación"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                Return "Aceptación de Cancelación"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                Return "Plazo vencido"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                Return "En proceso"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
                Return "Solicitud Rechazada"
            Case CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                Return "Rechazo Cancelación"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Returns False when the invoice still has a live dependant. The first check looks for a
    ''' related document, found by series, folio and UUID, whose comprobante has a UUID and is not
    ''' cancelled at SAT. The second looks for a received payment complement with a UUID whose
    ''' iscancelled column is False. Related rows whose comprobante cannot be loaded, or has no
    ''' UUID, are ignored. Example: one related document already cancelled and one payment
    ''' complement still active gives False at the second check.
    ''' </summary>
    Public Function EsCancelable(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            Dim lComprobanteInfoTemp As CLS_ComprobanteInfo
            Dim lDocumentoRelacionBAL As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_DocumentoRelacionDAO
            ' Single quotes in the UUID are doubled because the UUID is embedded as a quoted
            ' literal in the filter text handed to the DAO.
            Dim lDocumentoRelacionList = lDocumentoRelacionBAL.GetDocumentosRelacionTableBySerieAndFolio(ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber, String.Format("C.uuid = '{0}'", Replace(ComprobanteInfo.UUID, "'", "''")))


            If lDocumentoRelacionList IsNot Nothing Then
                If lDocumentoRelacionList.Count > 0 Then
                    For Each DocRelInfoTemp In lDocumentoRelacionList
                        lComprobanteInfoTemp = New CLS_ComprobanteInfo
                        lComprobanteInfoTemp.Id = DocRelInfoTemp.ComprobanteId
                        lComprobanteInfoTemp.ComprobanteBookId = DocRelInfoTemp.ComprobanteBookId
                        lComprobanteInfoTemp = mCFDIBAL.GetComprobante(lComprobanteInfoTemp)
                        If lComprobanteInfoTemp IsNot Nothing Then
                            If Not String.IsNullOrWhiteSpace(lComprobanteInfoTemp.UUID) Then
                                ' The first related comprobante that is not cancelled ends the
                                ' method, so later ones are never loaded.
                                If Not lComprobanteInfoTemp.isCancelledSAT Then
                                    Return False
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            'Verificamos si la factura actual no cuenta con complementos de PAGO para poder ser cancelada
            Dim lRecepcionPagosBAL As New CLS_RecepcionPagosBAL
            ' Payment complements are fetched by the invoice UUID. A DBNull in the iscancelled
            ' column makes CBool throw, which surfaces as the wrapped error below.
            Dim ldtComplementosRecibidos As DataTable = lRecepcionPagosBAL.GetComprobantesByUUID(ComprobanteInfo.UUID)
            If ldtComplementosRecibidos IsNot Nothing Then
                If ldtComplementosRecibidos.Rows.Count > 0 Then
                    For Each ldrComprobantePago As DataRow In ldtComplementosRecibidos.Rows
                        If Not String.IsNullOrWhiteSpace(ldrComprobantePago.Item("uuid").ToString) Then
                            If Not CBool(ldrComprobantePago.Item("iscancelled")) Then
                                Return False
                            End If
                        End If
                    Next
                End If
            End If

            ' Reached when there are no related documents and no complements, or when every one of
            ' them is cancelled or has no UUID.
            Return True
        Catch ex As Exception
            ' Lookup failures are rethrown with this prefix instead of being reported as False, so
            ' a False result always means a live dependant was found.
            Throw New Exception(String.Format("Error al consultar si la factura es cancelable, {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The checks run cheapest first, and each one returns False as soon as it applies. The total
    ''' test comes before any database lookup, and only an invoice that passes every check needs the
    ''' receiver's acceptance.
    ''' </summary>
    Public Function RequiereAceptacion(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            ' A total of exactly 5000 needs no acceptance; 5000.01 moves on to the type checks.
            If ComprobanteInfo.Total <= 5000 Then
                Return False
            End If

            Dim lTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            ' The operation type decides the CFD kind. Nomina, Egreso, Traslado, Pago and
            ' retention types never need acceptance, whatever their total.
            Dim lTipoComprobanteInfo As CLS_TipoComprobanteInfo = lTipoComprobanteBAL.GetTipoComprobante(ComprobanteInfo.OperationType)

            If lTipoComprobanteInfo.TipoCfd = TypeCFD.Nomina Then Return False

            If lTipoComprobanteInfo.TipoCfd = TypeCFD.Egreso Then Return False

            If lTipoComprobanteInfo.TipoCfd = TypeCFD.Traslado Then Return False

            If lTipoComprobanteInfo.IsRetencion OrElse lTipoComprobanteInfo.TipoCfd = TypeCFD.Pago Then Return False

            'Verificar si es un CFD de público en general 
            If ComprobanteInfo.ReceptorRfc = FacturaHandler.PublicoEnGeneralRfcCFD3 Then Return False
            ' Together with the line above, this excludes invoices issued to either general-public
            ' RFC constant. The comparison is exact, with no trimming or case folding.
            If ComprobanteInfo.ReceptorRfc = FacturaHandler.PublicoEnGeneralRfcCFD4 Then Return False

            'Verificar que no hayan pasado las 72 horas (3 días) para pedir la cancelación
            If ComprobanteInfo.FechaTimbrado.AddHours(72) > Now Then
                ' Inside 72 hours of stamping no acceptance is needed. Stamped Monday 10:00 and
                ' checked Wednesday 10:00 is 48 hours, so False; checked Thursday 10:01 the window
                ' has passed and the method goes on to return True.
                Return False
            End If

            ' Only an invoice of an accepting type, totalling more than 5000, not issued to the
            ' general public and stamped more than 72 hours ago, reaches this line.
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("Error al consultar si la factura requiere aceptación. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The PAC text is normalised before matching: trimmed, upper-cased, spaces turned into
    ''' underscores, then passed through RemoveSpecialCharacters. For example " cancelado sin
    ''' aceptacion" becomes CANCELADO_SIN_ACEPTACION and maps to CanceladoSinAceptacion. A Nothing
    ''' argument throws at Trim, and this method has no handler.
    ''' </summary>
    Public Shared Function GetEnumEstatusCancelacion(ByVal EstatusCancelacion As String) As CLS_ComprobanteInfo.eEstatusCancelacion
        Dim lEstatusCancelacionLimpio As String = PROCNASA.Funciones.RemoveSpecialCharacters(EstatusCancelacion.Trim.ToUpper.Replace(" "c, "_"c))

        Select Case lEstatusCancelacionLimpio
            Case sEstatusCancelacion.Cancelado
                Return CLS_ComprobanteInfo.eEstatusCancelacion.Cancelado
            Case sEstatusCancelacion.CanceladoSinAceptacion
                Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoSinAceptacion
            Case sEstatusCancelacion.CanceladoConAceptacion
                Return CLS_ComprobanteInfo.eEstatusCancelacion.CanceladoConAceptacion
            ' This case and two others below compare with the enum member names from ToString
            ' rather than with sEstatusCancelacion constants, so they match only when the
            ' normalised text equals those names exactly.
            Case CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion.ToString
                Return CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
            Case sEstatusCancelacion.PlazoVencido
                Return CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
            Case sEstatusCancelacion.EnProceso
                Return CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
            Case CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada.ToString
                Return CLS_ComprobanteInfo.eEstatusCancelacion.SolicitudRechazada
            Case CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion.ToString
                Return CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
            ' Unmatched text, VIGENTE, NO_CANCELABLE and RECHAZO included, maps to Ninguno.
            Case Else
                Return CLS_ComprobanteInfo.eEstatusCancelacion.Ninguno
        End Select
    End Function

    ''' <summary>
    ''' Uses the same normalisation as GetEnumEstatusCancelacion. The member names are written in
    ''' upper case with underscores, so "Cancelable con aceptacion" normalises to
    ''' CANCELABLE_CON_ACEPTACION and matches; anything else returns NINGUNO.
    ''' </summary>
    Public Shared Function GetEnumEsCancelable(ByVal EsCancelable As String) As CLS_ComprobanteInfo.eEsCancelable
        Dim lEsCancelableLimpio As String = PROCNASA.Funciones.RemoveSpecialCharacters(EsCancelable.Trim.ToUpper.Replace(" "c, "_"c))

        Select Case lEsCancelableLimpio
            Case CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION.ToString
                Return CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_SIN_ACEPTACION
            Case CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_CON_ACEPTACION.ToString
                Return CLS_ComprobanteInfo.eEsCancelable.CANCELABLE_CON_ACEPTACION
            Case CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE.ToString
                Return CLS_ComprobanteInfo.eEsCancelable.NO_CANCELABLE
            Case Else
                Return CLS_ComprobanteInfo.eEsCancelable.NINGUNO
        End Select
    End Function

    ''' <summary>
    ''' Builds the HTML table that NotificarResumenCancelacionAdministrador puts in place of
    ''' {TABLA_TIMBRES}. The DataTable must contain the columns fechasolicitud, total, emisorrfc,
    ''' foliodocto, uuid and estatuscancelacion; otherwise Item throws and the wrapped error is
    ''' raised.
    ''' </summary>
    Public Function GetPlantilla(dt As DataTable) As String
        Try
            Dim sb As New Text.StringBuilder
            Dim lFechaTemp As New DateTime
            sb.AppendLine("<table id='simple-table' class='table table-striped table-bordered table-hover' style='font-size:14px;'>")
            sb.AppendLine("	<thead>")
            sb.AppendLine("		<tr>")
            sb.AppendLine("			<th>RFC emisor</th>")
            sb.AppendLine("			<th>Folio</th>")
            sb.AppendLine("			<th>UUID</th>")
            sb.AppendLine("			<th>Total</th>")
            sb.AppendLine("			<th>Fecha cancelación</th>")
            sb.AppendLine("			<th>Status</th>")
            sb.AppendLine("		</tr>")
            sb.AppendLine("	</thead>")
            sb.AppendLine("	<tbody>")
            Dim lFechaString As String
            For Each dr As DataRow In dt.Rows
                ' A blank request date leaves the cell empty. Any other value is parsed with CDate
                ' under the current culture and shown as a short date.
                If String.IsNullOrWhiteSpace(dr.Item("fechasolicitud").ToString) Then
                    lFechaString = String.Empty
                Else
                    lFechaTemp = CDate(dr.Item("fechasolicitud").ToString)
                    lFechaString = lFechaTemp.ToShortDateString.ToString
                End If
                sb.AppendLine("		<tr>")
                ' Total is read with CDbl, so a DBNull total throws. The C2 format follows the
                ' current culture: 1234.5 shows as $1,234.50 under a culture that uses $ and comma
                ' grouping.
                Dim lTotal As Double = CDbl(dr.Item("total"))
                sb.AppendLine(String.Format("<td>{0}</td>", dr.Item("emisorrfc").ToString))
                sb.AppendLine(String.Format("<td>{0}</td>", dr.Item("foliodocto").ToString))
                sb.AppendLine(String.Format("<td>{0}</td>", dr.Item("uuid").ToString))
                sb.AppendLine(String.Format("<td>{0}</td>", lTotal.ToString("C2")))
                sb.AppendLine(String.Format("<td>{0}</td>", lFechaString))
                ' The stored integer is cast to the enum and turned into its label, so a code with
                ' no label leaves the Status cell empty.
                sb.AppendLine(String.Format("<td>{0}</td>", GetEstatusCancelacion(CType(dr.Item("estatuscancelacion"), CLS_ComprobanteInfo.eEstatusCancelacion))))
                sb.AppendLine("		</tr>")
            Next
            sb.AppendLine("	</tbody>")
            sb.AppendLine("</table>")
            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(String.Format("Error al consultar la plantilla de facturas, {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds the one-row table that NotificarRespuestaAProveedorPlantilla puts in place of
    ''' {TABLA_TIMBRES}. The last column shows the date the mail is built, not a stored response
    ''' date.
    ''' </summary>
    Public Function GetPlantillaCancelacion(CancelacionInfo As CLS_FacturasCancelacion_Info) As String
        Dim lFechaString As String
        Try

            ' A FechaEmision that is Nothing or blank leaves the cell empty. Any other value is
            ' converted to DateTime, so text that cannot be read as a date throws.
            If CancelacionInfo.FechaEmision = Nothing Or String.IsNullOrWhiteSpace(CancelacionInfo.FechaEmision) Then
                lFechaString = String.Empty
            Else
                Dim lFechaTemp As DateTime = CancelacionInfo.FechaEmision
                lFechaString = lFechaTemp.ToShortDateString.ToString
            End If

            ' The opening table tag is the builder's initial content, which is why a bare
            ' AppendLine follows to end that line.
            Dim sb As New Text.StringBuilder("<table id='simple-table' class='table table-striped table-bordered table-hover' style='font-size:14px;'>")
            sb.AppendLine()
            sb.AppendLine("	<thead>")
            sb.AppendLine("		<tr>")
            sb.AppendLine("			<th>UUID</th>")
            sb.AppendLine("			<th>RFC receptor</th>")
            sb.AppendLine("			<th>Razón Social Receptor</th>")
            sb.AppendLine("			<th>Fecha emisión</th>")
            sb.AppendLine("			<th>Total</th>")
            sb.AppendLine("			<th>Fecha respuesta</th>")
            sb.AppendLine("		</tr>")
            sb.AppendLine("	</thead>")
            sb.AppendLine("	<tbody>")
            sb.AppendLine("		<tr>")
            ' UUID, RFCReceptor and ReceptorRazonSocial are each called with ToString, so any of
            ' them being Nothing throws and the wrapped error is raised.
            sb.AppendLine(String.Format("<td>{0}</td>", CancelacionInfo.UUID.ToString))
            sb.AppendLine(String.Format("<td>{0}</td>", CancelacionInfo.RFCReceptor.ToString))
            sb.AppendLine(String.Format("<td>{0}</td>", CancelacionInfo.ReceptorRazonSocial.ToString))
            sb.AppendLine(String.Format("<td>{0}</td>", lFechaString))
            sb.AppendLine(String.Format("<td>{0}</td>", CancelacionInfo.Total.ToString("C2")))
            sb.AppendLine(String.Format("<td>{0}</td>", Date.Now.ToShortDateString.ToString))
            sb.AppendLine("		</tr>")
            sb.AppendLine("	</tbody>")
            sb.AppendLine("</table>")

            Return sb.ToString
        Catch ex As Exception
            Throw New Exception(String.Format("Error al consultar la plantilla del correo de la consulta de una cancelación, {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Polls the PAC for issued invoices whose cancellation awaits the receiver's answer. Without
    ''' UUIDs it takes EnProceso requests of type RespuestaPendienteDeCliente, passing Horas to
    ''' GetEntityObjects; with UUIDs it takes those requests and ignores Horas. Each request goes
    ''' through three isolated steps (query, persist, release folio) and, when cancelled, three
    ''' optional follow-ups. The result is False when setup or any query step fails. Errors in the
    ''' persist or follow-up steps are only logged in Mensajes, which is created when Nothing.
    ''' </summary>
    Public Function ConsultarRespuestasPendientesDeClientes(Horas As Integer, ByRef Mensajes As List(Of String), Optional ByVal UUIDs As List(Of String) = Nothing, Optional ByVal ThrowExceptions As Boolean = False) As Boolean
        Dim lExito As Boolean = True 'Bandera que nos sirve para saber si la ejecución del proceso fué realizado con éxito
        If Mensajes Is Nothing Then
            Mensajes = New List(Of String) 'Inicializamos la instancia del arreglo de mensajes...
        End If
        Try
            ' Cleared first, so a failed or empty run never leaves the UUIDs of an earlier run in
            ' LastConsultedUUIDs.
            Me.lLastConsultedUUIDs = Nothing

            ' The certificate is loaded before any query because ObtenerEstatusDeCancelacion reads
            ' its key and certificate bytes in one PAC branch.
            mCertificadoInfo = mCertificadoBAL.GetCertificadoActivo(Now)
            If mCertificadoInfo Is Nothing Then
                Throw New Exception("No se encontró el certificado a utilizar en la generación del comprobante fiscal.")
            End If

            ' Reloaded on every run, so configuration changes made since construction are
            ' honoured.
            gGeneralConfig = mConfiguracionGeneralBAL.LoadGeneralConfiguracion()
            If gGeneralConfig Is Nothing Then
                Throw New Exception("Error al obtener la configuración general.")
            End If

            Dim ldtTemp As List(Of CLS_FacturasCancelacion_Info) = Nothing
            ' An empty list is treated like Nothing: passing New List(Of String) polls the
            ' hours-based selection rather than polling nothing.
            If UUIDs Is Nothing OrElse UUIDs.Count <= 0 Then
                ldtTemp = mCancelacionBAL.GetEntityObjects(CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso, Horas)
            Else
                ldtTemp = mCancelacionBAL.GetCancelacionesInfo(UUIDs, CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteDeCliente, CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso)
            End If

            If ldtTemp IsNot Nothing AndAlso ldtTemp.Count > 0 Then
                ' The count message is written only when records exist; the Else branch logs that
                ' none were found.
                Mensajes.Add(String.Format("{0} Se encontraron {1} facturas pendientes de verificar su estatus de cancelación.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), ldtTemp.Count))

                'Inicializamos los UUIDs de las facturas que se actualizaron
                lLastConsultedUUIDs = New List(Of String)

                Dim lFacturasCancelacionInfo As CLS_FacturasCancelacion_Info
                Dim lMensajeFolio As String = String.Empty
                Dim lComprobanteInfo As CLS_ComprobanteInfo
                Dim lEstatusActualizado As Boolean
                For Each lFacturasCancelacionInfo In ldtTemp
                    ' Per-record state is reset so that a failure on one request cannot carry the
                    ' previous request's flag, acknowledgement text or comprobante into the next.
                    lEstatusActualizado = False
                    lMensajeFolio = String.Empty
                    lComprobanteInfo = Nothing
                    Mensajes.Add(String.Format("{0} Verificando el estatus de cancelación para {1}{2}, {3}", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), lFacturasCancelacionInfo.FolioSerie, lFacturasCancelacionInfo.FolioNumber, lFacturasCancelacionInfo.UUID))
                    ' The UUID is recorded before the query, so it is listed even when the query
                    ' for it fails.
                    Me.lLastConsultedUUIDs.Add(lFacturasCancelacionInfo.UUID)
                    Try
                        lComprobanteInfo = New CLS_ComprobanteInfo
                        lComprobanteInfo.Id = lFacturasCancelacionInfo.ComprobanteId
                        lComprobanteInfo.ComprobanteBookId = lFacturasCancelacionInfo.ComprobanteBookId
                        ' The comprobante is loaded by the Id and book Id stored on the request.
                        ' ObtenerEstatusDeCancelacion then updates this object in place and
                        ' returns its new status.
                        lComprobanteInfo = mCFDIBAL.GetComprobante(lComprobanteInfo)
                        lFacturasCancelacionInfo.EstatusCancelacion = Me.ObtenerEstatusDeCancelacion(lComprobanteInfo, lFacturasCancelacionInfo, lMensajeFolio)
                        ' Only the statuses IsCancelled accepts set this flag, and every later
                        ' side effect in this iteration depends on it.
                        lEstatusActualizado = CBool(IsCancelled(lFacturasCancelacionInfo.EstatusCancelacion))
                        Mensajes.Add(String.Format("{0} El estatus de cancelación de la factura es {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), GetEstatusCancelacion(lFacturasCancelacionInfo.EstatusCancelacion)))
                    Catch exComprobante As Exception
                        Mensajes.Add(String.Format("{0} Ocurrió un error al actualizar la factura. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), exComprobante.Message))
                        ' A failed query marks the run as failed but, unless ThrowExceptions is
                        ' set, the loop continues. The persist step below still runs, using
                        ' whatever status the request already had.
                        lExito = False 'Terminó con error
                        If ThrowExceptions Then
                            ' With ThrowExceptions set, the message is rethrown as a new
                            ' exception. The outer Catch logs it again and rethrows once more, so
                            ' the same text appears twice in Mensajes.
                            Throw New Exception(exComprobante.Message)
                        End If
                    End Try

                    Try
                        ' Estatus is set to Activo and changes to CANCELADO only for a
                        ' cancellation. UpdateEstatusCancelacion writes it only inside the
                        ' cancelled branch, and only when the status is not zero.
                        lFacturasCancelacionInfo.Estatus = "Activo"
                        If lEstatusActualizado Then
                            lFacturasCancelacionInfo.FechaCancelacion = Now
                            lFacturasCancelacionInfo.Estatus = sEstatusCancelacion.Cancelado

                            'Actualizamos el estatus de la solicitud de cancelación
                            If lFacturasCancelacionInfo.EstatusCancelacion <> 0 Then
                                Me.mCancelacionBAL.UpdateEstatusCancelacion(lFacturasCancelacionInfo)
                            End If

                            'Cancelamos la factura en SmartKeeper...
                            Dim lOperacionInfoTemp As New CLS_OperacionInfo
                            ' The operation is marked cancelled both locally and at SAT, with the
                            ' current time. CancelledOn and CancelledOnSAT receive CStr(Now), so
                            ' the stored text follows the current culture's date format.
                            lOperacionInfoTemp.Id = lFacturasCancelacionInfo.OperacionId
                            lOperacionInfoTemp.BookId = lFacturasCancelacionInfo.OperacionBookId
                            lOperacionInfoTemp.IsCancelled = True
                            lOperacionInfoTemp.IsCancelledonSAT = True
                            lOperacionInfoTemp.CancelledOn = CStr(Now)
                            lOperacionInfoTemp.CancelledOnSAT = CStr(Now)
                            mOperacionDAO.UpdateStatusCanceladoCFDI(lOperacionInfoTemp)

                            ' These flags are set on the in-memory comprobante, so the status
                            ' update below, which receives this object, carries them with it.
                            lComprobanteInfo.IsCancelled = True
                            lComprobanteInfo.CancelledOn = Now
                            lComprobanteInfo.isCancelledSAT = True
                            lComprobanteInfo.CancelledOnSAT = Now
                        End If

                        If lComprobanteInfo IsNot Nothing Then
                            'Mensaje con la cancelación
                            If Not String.IsNullOrWhiteSpace(lMensajeFolio) Then
                                ' Only a non-blank text from ObtenerEstatusDeCancelacion replaces
                                ' the stored acknowledgement; a blank one keeps the existing
                                ' value.
                                lComprobanteInfo.AcuseCancelado = lMensajeFolio
                            End If
                            ' A negative status is never written to the comprobante; zero and
                            ' positive ones are.
                            If lFacturasCancelacionInfo.EstatusCancelacion >= 0 Then
                                lComprobanteInfo.EstatusCancelacion = lFacturasCancelacionInfo.EstatusCancelacion
                                mCFDIDAO.UpdateStatusComprobante(lComprobanteInfo) 'Actualizamos el estatus del comprobante fiscal.
                            End If
                        End If
                    Catch exFactura As Exception
                        Mensajes.Add(String.Format("{0} Ocurrió un error al actualizar la factura. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), exFactura.Message))
                    End Try

                    Try
                        If lEstatusActualizado Then
                            'liberamos el comprobante para poderlo usar en la facturacion de cfd_cfdi
                            Dim lInvoiceControl As New Interfaces.CLS_InvoiceControlBAL()
                            ' The folio is released by series, number and issuer RFC. Only when
                            ' that delete reports success is the invoice also cancelled through
                            ' CLS_FacturakServiceProxy, so a folio that was not registered
                            ' triggers no remote call.
                            If lInvoiceControl.Delete(lComprobanteInfo.FolioSeries, lComprobanteInfo.FolioNumber, lComprobanteInfo.EmisorRFC) Then
                                'liberamos la factura en la bases de cfd_cfdi 
                                Dim lCFDIClient As New CLS_FacturakServiceProxy
                                lCFDIClient.CancelaCFDI(lComprobanteInfo.EmisorRFC, lComprobanteInfo.UUID)
                            End If
                        End If
                    Catch ex As Exception
                        Mensajes.Add(String.Format("{0} Ocurrió un error al actualizar la factura. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), ex.Message))
                    End Try

                    ' The three follow-ups run only for a confirmed cancellation. Each has its own
                    ' Try, so a failure in one is logged and the next still runs.
                    If lEstatusActualizado AndAlso gGeneralConfig IsNot Nothing Then
                        If gGeneralConfig.IsAutomaticSending2Guardata Then
                            Dim lMessageToSendGuardata As String = String.Empty
                            Try
                                Dim lIsIInGuardata As Boolean
                                Dim lIsCancelledInGuardata As Boolean
                                ' The instance CancelarEnGuardata acts only when
                                ' Interface2Guardata holds a CLS_Guardata object. Otherwise both
                                ' flags stay False and nothing is logged.
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IdGuardataProject > 0 AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                    CancelarEnGuardata(lComprobanteInfo.UUID, gGeneralConfig.IdGuardataProject, lIsIInGuardata, lIsCancelledInGuardata)
                                End If

                                If lIsCancelledInGuardata Then
                                    Mensajes.Add(String.Format("{0} Se canceló el CFD en el Guardados.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat)))
                                End If
                            Catch ex1 As Exception
                                lMessageToSendGuardata = ex1.Message
                            End Try

                            If Not String.IsNullOrWhiteSpace(lMessageToSendGuardata) Then
                                Mensajes.Add(String.Format("{0} Ocurrió un error al actualizar la factura. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), lMessageToSendGuardata))
                            End If
                        End If

                        'Contabilidad
                        If gGeneralConfig.CxCContabilizaAutomatica Then
                            Dim lMessageToSendCXC As String = String.Empty
                            Try
                                ' ContabilizarCancelacion returns an empty string when it does not
                                ' throw. Any text it returns, or the text of an exception it
                                ' raises, is logged with the error prefix.
                                lMessageToSendCXC = ContabilizarCancelacion(lComprobanteInfo.FolioSeries, lComprobanteInfo.FolioNumber)
                            Catch ex As Exception
                                lMessageToSendCXC = ex.Message
                            End Try
                            If Not String.IsNullOrWhiteSpace(lMessageToSendCXC) Then
                                Mensajes.Add(String.Format("{0} Ocurrió un error al actualizar la factura. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), lMessageToSendCXC))
                            End If
                        End If

                        'Enviamos el acuse
                        If gGeneralConfig.IsAutoSendAcuse Then
                            Dim lMessageToSendEmail As String = String.Empty
                            Try
                                ' The acknowledgement goes to the receiver address stored on the
                                ' cancellation request, not to the address already on the
                                ' comprobante.
                                lComprobanteInfo.Email = lFacturasCancelacionInfo.EmailReceptor
                                ' EnviarAcuse returns Nothing for a comprobante without a positive
                                ' Id and a text in every other case. Every non-blank return,
                                ' success text included, is logged through the message format
                                ' below.
                                lMessageToSendEmail = Me.EnviarAcuse(lComprobanteInfo)
                            Catch ex1 As Exception
                                lMessageToSendEmail = ex1.Message
                            End Try
                            If Not String.IsNullOrWhiteSpace(lMessageToSendEmail) Then
                                Mensajes.Add(String.Format("{0} Ocurrió un error al actualizar la factura. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), lMessageToSendEmail))
                            End If
                        End If
                    End If

                Next
            Else
                Mensajes.Add(String.Format("{0} No se encontraron facturas pendientes de verificar su estatus de cancelación.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat)))
            End If
        Catch ex As Exception
            Mensajes.Add(String.Format("{0} Ocurrió un error al consultar las facturas pendientes de verificar su estatus de cancelación. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), ex.Message))
            ' Setup failures, such as a missing certificate or configuration, end the whole run.
            ' Requests processed before a failure keep their saved changes.
            lExito = False 'Terminó con error
            If ThrowExceptions Then
                Throw New Exception(ex.Message)
            End If
        End Try
        Return lExito
    End Function

    ''' <summary>
    ''' Polls for cancellations that suppliers requested on invoices the company received. It
    ''' refreshes stored requests through ActualizarEstatusCfdi, asks the PAC for the UUIDs still
    ''' awaiting an answer, and lets SolicitudesCanceladasVencidas expire stored requests the PAC no
    ''' longer lists. Each remaining UUID is then registered as an EnProceso request with a detail
    ''' stamped with the CONSREC folio. Mensajes is ByVal and never created here, so the caller must
    ''' pass a list.
    ''' </summary>
    Public Function ConsultarRespuestasPendientesAProveedores(ByVal Mensajes As List(Of String), Optional ByVal ThrowExceptions As Boolean = False) As Boolean
        Dim lSqlCommandWithTransaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
        Try
            Dim lCompaniaInfo As CLS_CompaniaInfo
            Dim lConfiguracionPacInfo As EntityObjects.CLS_ConfiguracionPacInfo
            Dim lFacturaHandler As FacturaHandler
            Dim lFacturasCancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info

            Me.lLastConsultedUUIDs = Nothing

            '### Inicializamos la configuración general
            Me.ActualizarEstatusCfdi(EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor)
            ' The configuration is reloaded only after ActualizarEstatusCfdi has run, so that
            ' refresh works with whatever gGeneralConfig already held.
            gGeneralConfig = mConfiguracionGeneralBAL.LoadGeneralConfiguracion() 'Obtenemos la configuración general
            If gGeneralConfig Is Nothing Then
                Throw New Exception("Error al obtener la configuración general.")
            End If
            lCompaniaInfo = mCompaniaBAL.GetCompaniaInfo() 'Obtenemos la compañia
            If lCompaniaInfo Is Nothing Then
                Throw New Exception("Error al obtener la compañia.")
            End If
            ' The company RFC is required because it identifies the company both in the PAC
            ' request and as RFCReceptor on every registered request.
            If String.IsNullOrWhiteSpace(lCompaniaInfo.RFC) Then
                Throw New Exception("El RFC de la compañia está vacío.")
            End If
            lFacturaHandler = New FacturaHandler()

            Dim lSolicitudCancelacionUUIDs As List(Of String) = Nothing 'Los UUIDs

            Dim mms As New CLS_ConfiguracionPacBAL
            lConfiguracionPacInfo = mms.GetConfiguracionPAC()

            ' The transaction covers the series and folio-control reads. It is committed only
            ' after every UUID has been saved, and rolled back if any step throws.
            lSqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString) 'Inicializamos el commando
            '##
            Dim lSerieInfo As CLS_SerieInfo = New CLS_SerieBAL With
                {.ConnectionString = ConnectionString}.GetSerieFolio(SeriesDefault.RecibidasConsultasCancelacion, 0, lSqlCommandWithTransaction, False)
            If lSerieInfo Is Nothing Then Throw New Exception(String.Format("No se encontró la serie de facturas recibidas de consultas '{0}'.", SeriesDefault.RecibidasConsultasCancelacion)) 'Obtenemos la serie

            'Verificamos la disponibilidad de los folios
            Dim mFoliosControlBAL As New CLS_FoliosControlBAL With {.ConnectionString = Me.ConnectionString}
            Dim lFoliosControlInfo As New CLS_FoliosControlInfo
            ' Folio availability is checked only for the Unificado CFD version. With 100 folios
            ' bought, 100 consumed passes and 101 consumed throws.
            If gGeneralConfig.CFDVersion = eCFDVersion.Unificado Then 'Check if there is available folios
                lFoliosControlInfo = mFoliosControlBAL.GetFoliosControl(lSqlCommandWithTransaction)
                If lFoliosControlInfo Is Nothing OrElse lFoliosControlInfo.FolioConsumidos > lFoliosControlInfo.FoliosComprados Then Throw New Exception(String.Format("No hay folios disponibles para la serie de facturas recibidas de consultas '{0}'.", SeriesDefault.RecibidasConsultasCancelacion)) 'Obtenemos la serie
            End If

            ' Both branches make the same PAC call. Outside production each first shows a Windows
            ' Forms message box, so in test mode this path needs an interactive session.
            Select Case gGeneralConfig.PSECFDIconsultas
                Case ePSECFDI.InvoiceOne
                    If Not gGeneralConfig.CFDIEnProduccion Then 'Si es de pruebas de comercio digital mostramos el mensaje
                        Windows.Forms.MessageBox.Show("Prueba para la consultar de cancelaciones pendientes por responder a proveedores de Comercio Digital.")
                    End If
                    lSolicitudCancelacionUUIDs = lFacturaHandler.InvoiceOneCancelacionesPendientesPorResponder(gGeneralConfig.CFDIEnProduccion, lConfiguracionPacInfo.Usuario, lConfiguracionPacInfo.Password, lCompaniaInfo.RFC)
                Case Else
                    If Not gGeneralConfig.CFDIEnProduccion Then 'Si es de pruebas de comercio digital mostramos el mensaje
                        Windows.Forms.MessageBox.Show("Prueba para la consultar de cancelaciones pendientes por responder a proveedores de Comercio Digital.")
                    End If
                    lSolicitudCancelacionUUIDs = lFacturaHandler.InvoiceOneCancelacionesPendientesPorResponder(gGeneralConfig.CFDIEnProduccion, lConfiguracionPacInfo.Usuario, lConfiguracionPacInfo.Password, lCompaniaInfo.RFC)
            End Select

            ' Must run before the UUIDs are used. It removes from this same list every UUID that
            ' already has a stored pending request, and it expires stored requests the PAC no
            ' longer returns.
            SolicitudesCanceladasVencidas(lSolicitudCancelacionUUIDs)

            ' Assigned after the trimming, so LastConsultedUUIDs holds only UUIDs with no stored
            ' pending request.
            Me.lLastConsultedUUIDs = lSolicitudCancelacionUUIDs

            Dim lCountCancelaciones As Integer = 0
            ' A Nothing answer from the PAC counts as zero requests; the run still commits and
            ' returns True.
            If lSolicitudCancelacionUUIDs IsNot Nothing Then lCountCancelaciones = lSolicitudCancelacionUUIDs.Count

            Mensajes.Add(String.Format("{0} Se encontraron {1} facturas pendientes de verificar su estatus de cancelación a proveedores.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), lCountCancelaciones))
            If lCountCancelaciones > 0 Then
                Dim lFechaConsulta As DateTime = Now
                'for der la consulta de las cancelaciones pendientes por responder a proveedores
                For Each UUID In lSolicitudCancelacionUUIDs
                    ' An existing request for the UUID is reused and retyped as
                    ' RespuestaPendienteAProveedor; otherwise a new request object is created.
                    lFacturasCancelacionInfo = Me.mFacturasCancelacionBAL.GetCancelacionInfo(UUID)

                    If lFacturasCancelacionInfo Is Nothing Then
                        lFacturasCancelacionInfo = New EntityObjects.CLS_FacturasCancelacion_Info() 'Inicializamos el objeto...
                    End If

                    '++++ PENDIENTE POR RESPONDER A PROVEEDOR...
                    With lFacturasCancelacionInfo 'Solicitud pendiente por responder a proveedor...
                        'Completa la Información
                        .Tipo = EntityObjects.CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor
                        'Instancia la nueva consulta
                        .UUID = UUID
                        ' A request date on or before 1 January 1900, such as the default Date
                        ' value, counts as unset and takes the time of this query. A real earlier
                        ' date is kept.
                        If .FechaSolicitud <= New Date(1900, 1, 1) Then
                            .FechaSolicitud = lFechaConsulta
                        End If
                        .EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.EnProceso
                        ' The company is the receiver of a supplier's invoice, so its RFC fills
                        ' RFCReceptor.
                        .RFCReceptor = lCompaniaInfo.RFC
                    End With

                    Dim lDetailInfo As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
                    lDetailInfo.FechaConsulta_ = lFechaConsulta
                    lDetailInfo.Usuario_ = PROCNASA.GLOBAL.gUsuario.Login
                    lDetailInfo.UUID_ = lFacturasCancelacionInfo.UUID
                    ' Every detail in one run carries the same series and NextFolio, because
                    ' lSerieInfo is read once before the loop.
                    lDetailInfo.FolioSerie_ = lSerieInfo.Serie
                    lDetailInfo.FolioNumber_ = CStr(lSerieInfo.NextFolio)
                    lDetailInfo.PSECFDI_ = ePSECFDI.InvoiceOne

                    If lFacturasCancelacionInfo.Details Is Nothing Then lFacturasCancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                    lFacturasCancelacionInfo.Details.Add(lDetailInfo)

                    Me.mFacturasCancelacionBAL.Save(lFacturasCancelacionInfo)

                Next
            End If

            lSqlCommandWithTransaction.CommitTransaction()
            lSqlCommandWithTransaction.Dispose()
            lSqlCommandWithTransaction = Nothing

            Return True 'Terminó con éxito
        Catch ex As Exception
            If lSqlCommandWithTransaction IsNot Nothing Then
                lSqlCommandWithTransaction.RollBackTransaction()
            End If
            Mensajes.Add(String.Format("{0} Ocurrió un error al consultar las facturas pendientes de verificar su estatus de cancelación a proveedores. {1}.", Now.ToString(PROCNASA.GLOBAL.gLongTimeFormat), ex.Message))
            If ThrowExceptions Then
                ' With ThrowExceptions set, the error is both logged in Mensajes and rethrown
                ' under a different prefix.
                Throw New Exception(String.Format("Error al consultar las cancelaciones pendientes de responder a proveedores. {0}", ex.Message))
            End If
            Return False 'Terminó con error
        Finally
            ' After a successful commit the variable is Nothing, so this disposes the command only
            ' on the error path, after the rollback.
            If lSqlCommandWithTransaction IsNot Nothing Then
                lSqlCommandWithTransaction.Dispose()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Consulta y actualiza el estatus de cancelación del CFDI
    ''' </summary>
    ''' <param name="ComprobanteInfo">Datos del comprobante a cancelar</param>
    ''' <param name="CancelacionInfo">Datos de la Solicitud de Cancelación del CFD</param>
    ''' <returns>Retorna el estatus de cancelación del CFDI</returns>
    Public Function ObtenerEstatusDeCancelacion(ComprobanteInfo As CLS_ComprobanteInfo, CancelacionInfo As EntityObjects.CLS_FacturasCancelacion_Info, ByRef AcuseXML As String) As CLS_ComprobanteInfo.eEstatusCancelacion
        Dim lSqlCommandWithTransaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
        Try
            'Verificamos si se va a facturar en producción, o en pruebas
            If gGeneralConfig IsNot Nothing Then
                Dim lCFDIEnProd As Boolean = gGeneralConfig.CFDIEnProduccion
            End If

            'Obtenemos la configuración del PAC
            Dim lConfiguracionPacBAL As New CLS_ConfiguracionPacBAL
            Dim lConfiguracionPacInfo As EntityObjects.CLS_ConfiguracionPacInfo = lConfiguracionPacBAL.GetConfiguracionPAC()

            'Obtenemos la serie de cancelaciones
            lSqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            ' The CANC series is read and locked first, then the CONS series. Both must exist, or
            ' the call fails before the PAC is contacted.
            Dim lSerieInfo As CLS_SerieInfo = Me.mSerieBAL.GetSeriesBySerieWithTransact(SeriesDefault.Cancelacion, lSqlCommandWithTransaction)
            If lSerieInfo Is Nothing Then Throw New Exception(String.Format("No se encontró la serie '{0}' para las facturas canceladas recibidas.", SeriesDefault.Cancelacion))
            ' Each series row is locked inside the transaction before any folio is read from it
            ' later in this method.
            LockBookByUpdate(CLS_SerieDAO.BookName, lSerieInfo.Id, lSqlCommandWithTransaction)

            'Obtenemos la serie de consultas de cancelación
            lSerieInfo = Me.mSerieBAL.GetSeriesBySerieWithTransact(SeriesDefault.ConsultasCancelacion, lSqlCommandWithTransaction)
            If lSerieInfo Is Nothing Then Throw New Exception(String.Format("No se encontró la serie '{0}' para las facturas canceladas recibidas.", SeriesDefault.ConsultasCancelacion))
            LockBookByUpdate(CLS_SerieDAO.BookName, lSerieInfo.Id, lSqlCommandWithTransaction)


            Dim lFoliosControlBAL As New CLS_FoliosControlBAL
            lFoliosControlBAL.ConnectionString = ConnectionString
            Dim lFoliosControlInfo As CLS_FoliosControlInfo
            If gGeneralConfig.CFDVersion = eCFDVersion.Unificado Then 'Check if there is available folios
                lFoliosControlInfo = lFoliosControlBAL.GetFoliosControl(lSqlCommandWithTransaction)
                If lFoliosControlInfo Is Nothing OrElse lFoliosControlInfo.FolioConsumidos > lFoliosControlInfo.FoliosComprados Then Throw New Exception("No hay folios disponibles para la serie de facturas recibidas de consultas '{0}'.")
            End If

            '------------------------------------------------------------------------------------------
            ' Funciones HANDLER para la generacion y timbrado de facturas
            '------------------------------------------------------------------------------------------  
            ' Declaracion de objeto Handler para consultar y actualizar CFDI con CancelacionEstatus
            Dim lClientHandler As New FacturaHandler

            ' Declaracion de objeto CfdiStatus Base para uso en los Handlers 
            Dim lCFDICancelacionInfo As FacturaHandler.CfdiStatusInfo = Nothing

            ' An ePSECFDI value without a case leaves lCFDICancelacionInfo Nothing. No status is
            ' then applied, and the folio is chosen from the status the comprobante already had.
            Select Case gGeneralConfig.PSECFDIconsultas
                ' This branch authenticates with UserName and Password from the general
                ' configuration; the other two branches use the PAC configuration's credentials.
                Case ePSECFDI.NoDefinido, ePSECFDI.FinkOK
                    'Funcion para verificar el arreglo estatus de cancelacion cancelado
                    lCFDICancelacionInfo = lClientHandler.EdicomConsultaCFDI(gGeneralConfig.CFDIEnProduccion,
                                                     gGeneralConfig.UserName,
                                                     gGeneralConfig.Password,
                                                     CancelacionInfo.RFCEmisor,
                                                     (CancelacionInfo.RFCReceptor),
                                                     CancelacionInfo.UUID,
                                                     CancelacionInfo.Total)
                Case ePSECFDI.ComercioDigital
                    'Descripcion de la carga del llamado al pac comercio digital accediendo a la consulta cfdi  
                    'Descripcion de Carga
                    Dim lDescripcionDeConsulta As String = "CONSULTA SOLICITUD CFDI"
                    ' The active certificate's key and certificate bytes are sent Base64-encoded
                    ' together with its password, so mCertificadoInfo must already be loaded. The
                    ' description text marks the call as a consultation.
                    lCFDICancelacionInfo = lClientHandler.ComercioDigitalCancelaCFDI33(gGeneralConfig.CFDIEnProduccion,
                                                         lConfiguracionPacInfo.Usuario,
                                                         lConfiguracionPacInfo.Password,
                                                         lDescripcionDeConsulta,
                                                         CancelacionInfo.RFCEmisor,
                                                         CancelacionInfo.UUID,
                                                         mCertificadoInfo.Password,
                                                         (Convert.ToBase64String(mCertificadoInfo.KeyFileBytes)), (Convert.ToBase64String(mCertificadoInfo.CetificateFileBytes)),
                                                         CancelacionInfo.EmailEmisor,
                                                         CancelacionInfo.EmailReceptor,
                                                         CancelacionInfo.RFCReceptor,
                                                         CancelacionInfo.Total,
                                                         CancelacionInfo.TipoComprobante)

                Case ePSECFDI.FacturaHoy, ePSECFDI.SmartWeb, ePSECFDI.FacturaHoyVS, ePSECFDI.InvoiceOne
                    lCFDICancelacionInfo = lClientHandler.InvoiceOneConsultaCFDI(gGeneralConfig.CFDIEnProduccion, lConfiguracionPacInfo.Usuario, lConfiguracionPacInfo.Password,
                                                         CancelacionInfo.UUID, CancelacionInfo.RFCEmisor, CancelacionInfo.RFCReceptor, CancelacionInfo.Total)
            End Select

            Dim lResult As Boolean = True
            If lCFDICancelacionInfo IsNot Nothing Then
                ' lResult stays True when the PAC gave no answer. A False result is raised only
                ' after the commit, so the folio and the new detail are kept even then.
                lResult = mCFDIBAL.SetComprobanteEstatusCancelacion(ComprobanteInfo, lCFDICancelacionInfo, gGeneralConfig.PSECFDIconsultas) 'Agregamos el estatus de cancelación del comprobante.
            End If

            Dim lFolio As Long
            ' Cancelled statuses take a folio from the CANC series and reuse the comprobante's
            ' FolioCancelacion when it is above zero: with FolioCancelacion 12 the folio stays 12,
            ' with 0 and NextFolio 57 it becomes 57. Any other status reads NextFolio of the CONS
            ' series on every query.
            If IsCancelled(ComprobanteInfo.EstatusCancelacion) Then
                lSerieInfo = Me.mSerieBAL.GetSerieFolio(SeriesDefault.Cancelacion, ComprobanteInfo.FolioCancelacion, lSqlCommandWithTransaction, False)
                lFolio = CLng(If(CDbl(ComprobanteInfo.FolioCancelacion) > 0, ComprobanteInfo.FolioCancelacion, lSerieInfo.NextFolio)) 'Obtenemos un folio incremental
                ComprobanteInfo.FolioCancelacion = lFolio
                ' Enum.TryParse sets PSECFDICAN to the enum's default value when the PAC text
                ' names no ePSECFDI member.
                If lCFDICancelacionInfo IsNot Nothing Then [Enum].TryParse(Of ePSECFDI)(lCFDICancelacionInfo.PAC, ComprobanteInfo.PSECFDICAN)
            Else
                lSerieInfo = Me.mSerieBAL.GetSerieFolio(SeriesDefault.ConsultasCancelacion, 0, lSqlCommandWithTransaction, False)
                lFolio = lSerieInfo.NextFolio 'Obtenemos un folio incremental
            End If

            ' The request takes the comprobante's status whether or not the PAC answered.
            CancelacionInfo.EstatusCancelacion = ComprobanteInfo.EstatusCancelacion

            Dim lDetailInfoBillingPDF As EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo 'objeto detalle de la factura

            lDetailInfoBillingPDF = New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo
            With lDetailInfoBillingPDF
                .FechaConsulta_ = Now 'lfecha de consulta del pdf
                .Usuario_ = PROCNASA.GLOBAL.gUsuario.Login 'Inicalizamos el usuario
                .UUID_ = CancelacionInfo.UUID 'Inicalizamos el UUID
                .FolioSerie_ = lSerieInfo.Serie 'inicializamos la serie del folio del pdf
                .FolioNumber_ = CStr(lFolio) 'inicalizamos folio del pdf 
                If lCFDICancelacionInfo IsNot Nothing Then [Enum].TryParse(Of ePSECFDI)(lCFDICancelacionInfo.PAC, .PSECFDI_) 'Guardamos el PAC que se usó
            End With

            If CancelacionInfo.Details Is Nothing Then CancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
            CancelacionInfo.Details.Add(lDetailInfoBillingPDF)

            ' The request is saved with its new detail and status before the transaction is
            ' committed.
            Me.mCancelacionBAL.Save(CancelacionInfo) 'Actualiza el estatus.

            lSqlCommandWithTransaction.CommitTransaction()
            lSqlCommandWithTransaction.Dispose()
            lSqlCommandWithTransaction = Nothing

            If Not lResult Then
                Throw New Exception(String.Format("Error al actualizar el estatus de cancelación del CFDI {0}{1}.", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
            End If

            ' ConsultarRespuestasPendientesDeClientes tests this returned status with IsCancelled.
            Return ComprobanteInfo.EstatusCancelacion
        Catch ex As Exception
            ' On any failure the transaction is rolled back and the error rethrown with a prefix.
            ' ConsultarRespuestasPendientesDeClientes catches it per request and moves on.
            If lSqlCommandWithTransaction IsNot Nothing Then lSqlCommandWithTransaction.RollBackTransaction()
            Throw New Exception(String.Format("Error al actualizar el estatus de cancelación del CFDI. {0}", ex.Message))
        Finally
            If lSqlCommandWithTransaction IsNot Nothing Then
                lSqlCommandWithTransaction.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Declared without a return type; it returns no value. It compares stored pending supplier
    ''' requests with the UUIDs the PAC still reports as pending. A stored request whose UUID is in
    ''' the list is left untouched and its UUID is removed from the caller's list; every other
    ''' stored request is marked PlazoVencido with Estatus CANCELADO and saved. With a Nothing list,
    ''' all stored pending requests expire. Example: stored {A, B} and PAC list {B, C} expire A and
    ''' leave the list as {C}.
    ''' </summary>
    Public Function SolicitudesCanceladasVencidas(ByVal UUID As List(Of String))

        Try

            ' A local instance that shadows the field of the same name.
            Dim mFacturasCancelacionBAL As New CLS_FacturasCancelacion_BAL
            Dim ldtCancelacionesPorResponderProveedor As DataTable = Nothing
            ldtCancelacionesPorResponderProveedor = mFacturasCancelacionBAL.GetCancelacionesPendientes(CLS_FacturasCancelacion_Info.eTipoCancelacion.RespuestaPendienteAProveedor, True)
            Dim CancelacionInfo As CLS_FacturasCancelacion_Info
            Dim ldrDataRow As DataRow
            Dim lColumnNumIndice As Integer

            ' And evaluates both operands; neither one dereferences anything, so both are safe to
            ' evaluate.
            If ldtCancelacionesPorResponderProveedor IsNot Nothing And UUID IsNot Nothing Then
                Dim ListaSolicitudCancelacion As New List(Of CLS_FacturasCancelacion_Info)

                ' Each row is copied column by column. The table must contain every named column,
                ' including the one spelled foliserie, or Columns returns Nothing and the wrapped
                ' error is raised. Dates are parsed with Date.Parse under the current culture.
                For Each ldrDataRow In ldtCancelacionesPorResponderProveedor.Rows
                    CancelacionInfo = New CLS_FacturasCancelacion_Info
                    With CancelacionInfo 'CLS_FacturasCancelacion_Info instancia
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("id").Ordinal
                        .Id = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("tipo").Ordinal
                        .Tipo = CType(Convert.ToInt32(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString), CLS_FacturasCancelacion_Info.eTipoCancelacion)
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("emisorrfc").Ordinal
                        .RFCEmisor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("receptorrfc").Ordinal
                        .RFCReceptor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("email").Ordinal
                        .EmailEmisor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("emailreceptor").Ordinal
                        .EmailReceptor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("uuid").Ordinal
                        .UUID = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("foliserie").Ordinal
                        .FolioSerie = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("foliodocto").Ordinal
                        .FolioNumber = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("tipocfd").Ordinal
                        .TipoComprobante = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechaemision").Ordinal
                        If Not String.IsNullOrEmpty(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString) Then
                            lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechaemision").Ordinal
                            .FechaEmision = Date.Parse(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        End If
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("total").Ordinal
                        .Total = Convert.ToDouble(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("estatuscancelacion").Ordinal
                        .EstatusCancelacion = CType(Convert.ToInt32(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString), CLS_ComprobanteInfo.eEstatusCancelacion)
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechacancelacion").Ordinal
                        If Not String.IsNullOrEmpty(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString) Then
                            lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechacancelacion").Ordinal
                            .FechaCancelacion = Date.Parse(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        End If
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechasolicitud").Ordinal
                        If Not String.IsNullOrEmpty(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString) Then
                            lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechasolicitud").Ordinal
                            .FechaSolicitud = Date.Parse(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        End If
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("comprobantebookid").Ordinal
                        .ComprobanteBookId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("comprobanteid").Ordinal
                        .ComprobanteId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("operacionbookid").Ordinal
                        .OperacionBookId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("operacionid").Ordinal
                        .OperacionId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("emisorrazonsocial").Ordinal
                        .EmisorRazonSocial = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("receptorrazonsocial").Ordinal
                        .ReceptorRazonSocial = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        ' Every request built here records this method's name as its cancellation
                        ' reason.
                        .MotivoCancelacion = "SolicitudesCanceladasVencidas"
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("estatuscancelacion").Ordinal
                        ' Assigns the raw cell text again. Requests that expire get PlazoVencido
                        ' below, and requests kept as pending are not saved, so this value is
                        ' never written.
                        .EstatusCancelacion = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        .UsuarioEstatus = String.Empty
                    End With
                    ListaSolicitudCancelacion.Add(CancelacionInfo)
                Next

                Dim ControlPendiente As Integer = 0

                For Each ListaSolciitudesPendientesVencidas In ListaSolicitudCancelacion
                    For Each lUUID As String In UUID
                        If lUUID = ListaSolciitudesPendientesVencidas.UUID Then
                            ControlPendiente = 1
                            ' Exit For right after Remove must stay: continuing the For Each over
                            ' a list that has just been modified would throw an
                            ' InvalidOperationException.
                            UUID.Remove(lUUID)
                            Exit For
                        End If
                    Next

                    If ControlPendiente = 0 Or UUID Is Nothing Then
                        ListaSolciitudesPendientesVencidas.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                        ListaSolciitudesPendientesVencidas.Estatus = sEstatusCancelacion.Cancelado
                        mFacturasCancelacionBAL.Save(ListaSolciitudesPendientesVencidas)
                    End If
                    ' Reset so that each stored request is judged only by its own search.
                    ControlPendiente = 0
                Next


            ElseIf ldtCancelacionesPorResponderProveedor IsNot Nothing And UUID Is Nothing Then
                Dim ListaSolicitudCancelacion As New List(Of CLS_FacturasCancelacion_Info)
                For Each ldrDataRow In ldtCancelacionesPorResponderProveedor.Rows
                    CancelacionInfo = New CLS_FacturasCancelacion_Info
                    With CancelacionInfo 'CLS_FacturasCancelacion_Info instancia
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("id").Ordinal
                        .Id = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("tipo").Ordinal
                        .Tipo = CType(Convert.ToInt32(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString), CLS_FacturasCancelacion_Info.eTipoCancelacion)
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("emisorrfc").Ordinal
                        .RFCEmisor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("receptorrfc").Ordinal
                        .RFCReceptor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("email").Ordinal
                        .EmailEmisor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("emailreceptor").Ordinal
                        .EmailReceptor = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("uuid").Ordinal
                        .UUID = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("foliserie").Ordinal
                        .FolioSerie = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("foliodocto").Ordinal
                        .FolioNumber = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("tipocfd").Ordinal
                        .TipoComprobante = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechaemision").Ordinal
                        If Not String.IsNullOrEmpty(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString) Then
                            lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechaemision").Ordinal
                            .FechaEmision = Date.Parse(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        End If
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("total").Ordinal
                        .Total = Convert.ToDouble(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("estatuscancelacion").Ordinal
                        .EstatusCancelacion = CType(Convert.ToInt32(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString), CLS_ComprobanteInfo.eEstatusCancelacion)
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechacancelacion").Ordinal
                        If Not String.IsNullOrEmpty(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString) Then
                            lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechacancelacion").Ordinal
                            .FechaCancelacion = Date.Parse(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        End If
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechasolicitud").Ordinal
                        If Not String.IsNullOrEmpty(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString) Then
                            lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("fechasolicitud").Ordinal
                            .FechaSolicitud = Date.Parse(ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString)
                        End If
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("comprobantebookid").Ordinal
                        .ComprobanteBookId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("comprobanteid").Ordinal
                        .ComprobanteId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("operacionbookid").Ordinal
                        .OperacionBookId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("operacionid").Ordinal
                        .OperacionId = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("emisorrazonsocial").Ordinal
                        .EmisorRazonSocial = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("receptorrazonsocial").Ordinal
                        .ReceptorRazonSocial = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        .MotivoCancelacion = "SolicitudesCanceladasVencidas"
                        lColumnNumIndice = ldtCancelacionesPorResponderProveedor.Columns("estatuscancelacion").Ordinal
                        .EstatusCancelacion = ldrDataRow.Item(Convert.ToInt32(lColumnNumIndice.ToString)).ToString
                        .UsuarioEstatus = String.Empty
                    End With
                    ListaSolicitudCancelacion.Add(CancelacionInfo)
                Next

                ' With no PAC list, every stored pending request is marked PlazoVencido and saved.
                For Each ListaSolciitudesPendientesVencidas In ListaSolicitudCancelacion
                    ListaSolciitudesPendientesVencidas.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                    ListaSolciitudesPendientesVencidas.Estatus = sEstatusCancelacion.Cancelado
                    mFacturasCancelacionBAL.Save(ListaSolciitudesPendientesVencidas)
                Next

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Error al consultar las solicitudes canceladas vencidas.{0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Refreshes stored requests of type TipoPendiente from CLS_ComprobanteBAL.GetCfdiStatus. Rows
    ''' are skipped when they lack an issuer RFC, receiver RFC or UUID, when no status comes back,
    ''' when the cancellation status is blank, when the state normalises to EN_PROCESO, or when the
    ''' status maps to zero. A state of CANCELADO marks the request cancelled and sends the
    ''' cancellation through CancelarEnGuardata and to the received comprobante. Errors on a row are
    ''' swallowed, so the remaining rows still run.
    ''' </summary>
    Public Sub ActualizarEstatusCfdi(TipoPendiente As CLS_FacturasCancelacion_Info.eTipoCancelacion)
        Try
            Dim mFacturasCancelacionBAL As New CLS_FacturasCancelacion_BAL
            Dim ldtCancelacionesPendientes As DataTable = mFacturasCancelacionBAL.GetCancelacionesPendientes(TipoPendiente, True)
            Dim lDataRow As DataRow

            Dim FacCanInfo As CLS_FacturasCancelacion_Info

            If ldtCancelacionesPendientes IsNot Nothing Then
                If ldtCancelacionesPendientes.Rows.Count > 0 Then
                    Dim mReceivedComprobanteDAO As New Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO
                    ' True when the book named CLS_ComprobanteDAO.BookName exists; only then is a
                    ' received comprobante looked up and cancelled.
                    Dim lIsLoadedGuardata As Boolean = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).ChkifBookExists(CLS_ComprobanteDAO.BookName)
                    For Each lDataRow In ldtCancelacionesPendientes.Rows
                        Try
                            FacCanInfo = New CLS_FacturasCancelacion_Info
                            FacCanInfo.Id = lDataRow.Item("id").ToString
                            FacCanInfo.RFCEmisor = lDataRow.Item("emisorrfc").ToString
                            FacCanInfo.RFCReceptor = lDataRow.Item("receptorrfc").ToString
                            ' CDbl of a blank or DBNull total throws, and the empty Catch below
                            ' skips that row without a message.
                            FacCanInfo.Total = CDbl(lDataRow.Item("total").ToString)
                            FacCanInfo.UUID = lDataRow.Item("uuid").ToString
                            FacCanInfo.Estatus = lDataRow.Item("estatus").ToString

                            Dim lCfdiStatusInfo As CLS_CfdiStatusInfo
                            With FacCanInfo
                                If String.IsNullOrWhiteSpace(.RFCEmisor) Then Continue For
                                If String.IsNullOrWhiteSpace(.RFCReceptor) Then Continue For
                                If String.IsNullOrWhiteSpace(.UUID) Then Continue For

                                '+++ DESCRIPCION +++
                                lCfdiStatusInfo = CLS_ComprobanteBAL.GetCfdiStatus(.RFCEmisor, .RFCReceptor, .Total, .UUID)

                                If lCfdiStatusInfo Is Nothing OrElse String.IsNullOrWhiteSpace(lCfdiStatusInfo.EstatusCancelacion) OrElse PROCNASA.Funciones.RemoveSpecialCharacters(lCfdiStatusInfo.Estado.Trim.ToUpper.Replace(" "c, "_"c)) = sEstatusCancelacion.EnProceso Then Continue For
                            End With

                            '-+++++++++++++++++++-- REVISAMOS EL ESTATUS
                            FacCanInfo.EstatusCancelacion = GetEnumEstatusCancelacion(lCfdiStatusInfo.EstatusCancelacion)
                            ' A status that maps to zero is skipped without being saved.
                            If FacCanInfo.EstatusCancelacion = 0 Then Continue For

                            '+++ EXITO EN LA CANCELACION. ACTUALIZAMOS LA TABLA DE CLIENTES X CANCELADOS +++
                            Dim IsCanceladoSAT As Boolean = (lCfdiStatusInfo.Estado.Trim.ToUpper = sEstatusCancelacion.Cancelado)
                            FacCanInfo.Estatus = "Activo"
                            If IsCanceladoSAT Then 'Cancelado en SAT
                                FacCanInfo.FechaCancelacion = Now 'Se asigna la fecha actual
                                FacCanInfo.MotivoCancelacion = lCfdiStatusInfo.EstatusCancelacion
                                FacCanInfo.Estatus = sEstatusCancelacion.Cancelado
                                ' An expired deadline adds a suffix to the reason: a status text
                                ' "Plazo vencido" becomes "Plazo vencido (72 horas sin
                                ' respuesta)".
                                If FacCanInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido Then 'Si se vencio la cancelacion vamos
                                    If Not String.IsNullOrWhiteSpace(FacCanInfo.MotivoCancelacion) Then
                                        FacCanInfo.MotivoCancelacion &= " ("
                                    End If
                                    FacCanInfo.MotivoCancelacion &= "72 horas sin respuesta)"
                                End If
                            End If
                            ' Written for every row that reaches this point, cancelled or not, so
                            ' rows that are not cancelled still store their new status with
                            ' Estatus Activo.
                            mFacturasCancelacionBAL.UpdateEstatusCancelacion(FacCanInfo)

                            If IsCanceladoSAT Then 'Cancelado en SAT
                                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                                    Dim ComprobanteInfo As New CLS_ComprobanteInfo With {.UUID = FacCanInfo.UUID, .CancelledOnSAT = FacCanInfo.FechaCancelacion}
                                    ' The shared overload is called with ThrowException False, so
                                    ' a failure here neither stops the row nor is reported.
                                    CancelarEnGuardata(ComprobanteInfo, gGeneralConfig.IdGuardataProject, False)
                                End If

                                If lIsLoadedGuardata Then
                                    Dim lComprobante As CLS_ComprobanteInfo = mReceivedComprobanteDAO.GetComprobante(FacCanInfo.UUID)
                                    If lComprobante IsNot Nothing Then
                                        Dim lComprobanteBAL As New CLS_TipoComprobanteBAL()
                                        Dim lTipoComprobante As CLS_TipoComprobanteInfo = lComprobanteBAL.GetTipoComprobante(lComprobante.OperationType)
                                        ' The second argument tells CancelaComprobante whether the
                                        ' received document's type is a payment operation.
                                        Call mCFDIBAL.CancelaComprobante(lComprobante, lTipoComprobante.TipoOperacion = TipoOperacion.Pago)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Error al actualizar el estatus de cancelación de los CFDs, {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Accepts, on the company's behalf, a supplier's request to cancel the received invoice UUID.
    ''' It loads the certificate, configuration, company and PAC settings and checks CANCREC folios
    ''' inside a transaction. It then sends the acceptance signed with the certificate's PFX and
    ''' commits before handling the answers. Each returned status is stored on the matching request
    ''' with a new detail; a cancelled one also goes through CancelarEnGuardata and to the received
    ''' comprobante. A Nothing answer returns silently.
    ''' </summary>
    Public Sub AceptarCancelacion(UUID As String, Optional Motivo As String = "")
        Dim lSqlCommandWithTransaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
        Try
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se especificó el UUID de la factura a solicitar la cancelación.")
            mCertificadoInfo = mCertificadoBAL.GetCertificadoActivo(Now)
            If mCertificadoInfo Is Nothing Then Throw New Exception("No se encontró el certificado a utilizar en la generación del comprobante fiscal.")

            gGeneralConfig = mConfiguracionGeneralBAL.LoadGeneralConfiguracion()
            If gGeneralConfig Is Nothing Then Throw New Exception("Error al obtener la configuración general.")

            Dim lCompaniaInfo As CLS_CompaniaInfo = (New CLS_CompaniaBAL).GetCompaniaInfo() 'Obtenemos la compañia
            If lCompaniaInfo Is Nothing Then Throw New Exception("Error al obtener la compañia.")

            'Obtenemos la configuración del PAC
            Dim lConfiguracionPacBAL As New CLS_ConfiguracionPacBAL
            Dim lConfiguracionPacInfo As EntityObjects.CLS_ConfiguracionPacInfo = lConfiguracionPacBAL.GetConfiguracionPAC()

            lSqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            ' The CANCREC series is read inside the transaction, and its NextFolio is stamped on
            ' every detail this call saves.
            Dim lSerieInfo As CLS_SerieInfo = New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, lSqlCommandWithTransaction, False)
            If lSerieInfo Is Nothing Then Throw New Exception(String.Format("No se encontró la serie de facturas recibidas de consultas '{0}'.", SeriesDefault.RecibidasCancelacion))

            Dim mFoliosControlBAL As New CLS_FoliosControlBAL
            mFoliosControlBAL.ConnectionString = Me.ConnectionString
            Dim mFoliosControlInfo As New CLS_FoliosControlInfo
            If gGeneralConfig.CFDVersion = eCFDVersion.Unificado Then 'Check if there is available folios
                mFoliosControlInfo = mFoliosControlBAL.GetFoliosControl(lSqlCommandWithTransaction)
                If mFoliosControlInfo Is Nothing OrElse mFoliosControlInfo.FolioConsumidos > mFoliosControlInfo.FoliosComprados Then Throw New Exception(String.Format("No hay folios disponibles para la serie de facturas recibidas de consultas '{0}'.", SeriesDefault.RecibidasCancelacion)) 'Obtenemos la serie
            End If

            '-- Declaracion de objeto Handler para consultar y actualizar CFDI con CancelacionEstatus
            Dim lClientHandler As New FacturaHandler
            Dim lCFDICancelacionListInfo As List(Of FacturaHandler.CfdiStatusInfo)

            Select Case gGeneralConfig.PSECFDIconsultas
                Case ePSECFDI.InvoiceOne
                    ' Both branches send the same request. The UUID travels as a one-element
                    ' array, and the active certificate's PFX file and password sign it.
                    lCFDICancelacionListInfo = lClientHandler.InvoiceOneAceptaCancelacion(gGeneralConfig.CFDIEnProduccion, lConfiguracionPacInfo.Usuario, lConfiguracionPacInfo.Password, lCompaniaInfo.RFC, {UUID}, mCertificadoInfo.PfxFile, mCertificadoInfo.PfxPassword)
                Case Else
                    lCFDICancelacionListInfo = lClientHandler.InvoiceOneAceptaCancelacion(gGeneralConfig.CFDIEnProduccion, lConfiguracionPacInfo.Usuario, lConfiguracionPacInfo.Password, lCompaniaInfo.RFC, {UUID}, mCertificadoInfo.PfxFile, mCertificadoInfo.PfxPassword)
            End Select

            ' The commit comes before the answers are processed, so the transaction covers only
            ' the series read and the folio check; the saves below are not given this command.
            lSqlCommandWithTransaction.CommitTransaction()
            lSqlCommandWithTransaction.Dispose()
            lSqlCommandWithTransaction = Nothing

            If lCFDICancelacionListInfo Is Nothing Then
                Return
            End If
            '-+++++++--- CANCELADO DEL CONTRIBUYENTE
            Dim mReceivedComprobanteDAO As New Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO
            Dim IsLoadedGuardata As Boolean = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).ChkifBookExists(CLS_ComprobanteDAO.BookName)

            For Each CFDICancelacionInfo As FacturaHandler.CfdiStatusInfo In lCFDICancelacionListInfo

                ' The normalisation order differs from GetEnumEstatusCancelacion: here the text is
                ' trimmed, spaces become underscores, special characters are removed, and only
                ' then is it upper-cased.
                Dim IsCancelacionexitosa As String = PROCNASA.Funciones.RemoveSpecialCharacters(CFDICancelacionInfo.EstatusCancelacion.Trim.Replace(" "c, "_"c)).ToUpper

                Dim IsCancelledOn As Boolean = False
                Dim mCancelacionInfo As CLS_FacturasCancelacion_Info
                ' A request must already exist for every returned UUID, because the result is used
                ' without a Nothing check and a missing one throws on the first assignment.
                mCancelacionInfo = mCancelacionBAL.GetCancelacionInfo(CFDICancelacionInfo.UUID)
                ' The normalised status is tested first and records an acceptance together with
                ' the current user. The raw-text test runs only when the first fails, and stores
                ' PlazoVencido without a user. A status matching neither keeps the request's
                ' status but still saves it with a new detail.
                If IsCancelacionexitosa = FacturaHandler.ComercioDigitalEstatusCancelacion.Cancelado Then
                    IsCancelledOn = True
                    mCancelacionInfo.FechaCancelacion = CFDICancelacionInfo.Fecha
                    mCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.AceptacionCancelacion
                    mCancelacionInfo.MotivoCancelacion = Motivo
                    mCancelacionInfo.UsuarioEstatus = PROCNASA.GLOBAL.gUsuario.Login
                    mCancelacionInfo.Estatus = sEstatusCancelacion.Cancelado
                ElseIf CFDICancelacionInfo.EstatusCancelacion = FacturaHandler.ComercioDigitalEstatusCancelacion.Cancelado Then
                    IsCancelledOn = True
                    mCancelacionInfo.FechaCancelacion = CFDICancelacionInfo.Fecha
                    mCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                    mCancelacionInfo.MotivoCancelacion = Motivo
                    mCancelacionInfo.Estatus = sEstatusCancelacion.Cancelado
                End If

                Dim lDetailInfoBillingPDF As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo 'objeto detalle de la factura

                With lDetailInfoBillingPDF
                    .FechaConsulta_ = CFDICancelacionInfo.Fecha 'lfecha de consulta del pdf
                    .Usuario_ = PROCNASA.GLOBAL.gUsuario.Login 'Inicalizamos el usuario
                    .UUID_ = mCancelacionInfo.UUID 'Inicalizamos el UUID
                    .FolioSerie_ = lSerieInfo.Serie 'inicializamos la serie del folio del pdf
                    ' NextFolio comes from the lSerieInfo read before the commit, so all details
                    ' of one call share the same folio.
                    .FolioNumber_ = CStr(lSerieInfo.NextFolio) 'inicalizamos folio del pdf 
                    .PSECFDI_ = ePSECFDI.InvoiceOne
                End With

                If mCancelacionInfo.Details Is Nothing Then mCancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                mCancelacionInfo.Details.Add(lDetailInfoBillingPDF)

                ' Saved through mFacturasCancelacionBAL, although it was read through
                ' mCancelacionBAL.
                mFacturasCancelacionBAL.Save(mCancelacionInfo)

                If IsCancelledOn Then

                    If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                        ' The answer's acknowledgement XML and date reach the project record
                        ' through a temporary comprobante that carries only UUID, AcuseCancelado
                        ' and CancelledOnSAT.
                        Dim lComprobanteGuardata As New CLS_ComprobanteInfo With {.UUID = CFDICancelacionInfo.UUID, .AcuseCancelado = CFDICancelacionInfo.AcuseXml, .CancelledOnSAT = CFDICancelacionInfo.Fecha}
                        CancelarEnGuardata(lComprobanteGuardata, gGeneralConfig.IdGuardataProject, False)
                    End If

                    If IsLoadedGuardata Then
                        Dim lComprobante As CLS_ComprobanteInfo = mReceivedComprobanteDAO.GetComprobante(CFDICancelacionInfo.UUID)
                        If lComprobante IsNot Nothing Then
                            Dim lComprobanteBAL As New CLS_TipoComprobanteBAL()
                            Dim lTipoComprobante As CLS_TipoComprobanteInfo = lComprobanteBAL.GetTipoComprobante(lComprobante.OperationType)
                            Call mCFDIBAL.CancelaComprobante(lComprobante, lTipoComprobante.TipoOperacion = TipoOperacion.Pago)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The rollback happens only when the failure comes before the commit. After the commit
            ' the variable is Nothing and the error is just rethrown with this prefix.
            If lSqlCommandWithTransaction IsNot Nothing Then
                lSqlCommandWithTransaction.RollBackTransaction()
            End If
            Throw New Exception(String.Format("Error al confirmar la cancelación del CFDI. {0}", ex.Message))
        Finally
            If lSqlCommandWithTransaction IsNot Nothing Then
                lSqlCommandWithTransaction.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rejects a supplier's request to cancel the received invoice UUID, following the same steps
    ''' as AceptarCancelacion but with the rejection call. A RechazoCancelacion answer records the
    ''' rejection and the user and leaves the invoice valid. A PLAZO_VENCIDO answer is stored as
    ''' cancelled and sent on like an accepted one.
    ''' </summary>
    Public Sub RechazarCancelacion(UUID As String, Optional Motivo As String = "")
        Dim lSqlCommandWithTransaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
        Try
            If String.IsNullOrWhiteSpace(UUID) Then Throw New Exception("No se especificó el UUID de la factura a solicitar la cancelación.")
            mCertificadoInfo = mCertificadoBAL.GetCertificadoActivo(Now)
            If mCertificadoInfo Is Nothing Then Throw New Exception("No se encontró el certificado a utilizar en la generación del comprobante fiscal.")

            gGeneralConfig = mConfiguracionGeneralBAL.LoadGeneralConfiguracion()
            If gGeneralConfig Is Nothing Then Throw New Exception("Error al obtener la configuración general.")

            Dim lCompaniaInfo As CLS_CompaniaInfo = (New CLS_CompaniaBAL).GetCompaniaInfo() 'Obtenemos la compañia
            If lCompaniaInfo Is Nothing Then Throw New Exception("Error al obtener la compañia.")

            'Obtenemos la configuración del PAC
            Dim lConfiguracionPacBAL As New CLS_ConfiguracionPacBAL
            Dim lConfiguracionPacInfo As EntityObjects.CLS_ConfiguracionPacInfo = lConfiguracionPacBAL.GetConfiguracionPAC()

            lSqlCommandWithTransaction = New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            Dim lSerieInfo As CLS_SerieInfo = New CLS_SerieBAL With {.ConnectionString = Me.ConnectionString}.GetSerieFolio(SeriesDefault.RecibidasCancelacion, 0, lSqlCommandWithTransaction, False)
            If lSerieInfo Is Nothing Then Throw New Exception(String.Format("No se encontró la serie de facturas recibidas de consultas '{0}'.", SeriesDefault.RecibidasCancelacion))

            Dim mFoliosControlBAL As New CLS_FoliosControlBAL
            mFoliosControlBAL.ConnectionString = Me.ConnectionString
            Dim mFoliosControlInfo As New CLS_FoliosControlInfo
            If gGeneralConfig.CFDVersion = eCFDVersion.Unificado Then 'Check if there is available folios
                mFoliosControlInfo = mFoliosControlBAL.GetFoliosControl(lSqlCommandWithTransaction)
                If mFoliosControlInfo Is Nothing OrElse mFoliosControlInfo.FolioConsumidos > mFoliosControlInfo.FoliosComprados Then Throw New Exception(String.Format("No hay folios disponibles para la serie de facturas recibidas de consultas '{0}'.", SeriesDefault.RecibidasConsultasCancelacion)) 'Obtenemos la serie
            End If

            '-- Declaracion de objeto Handler para consultar y actualizar CFDI con CancelacionEstatus
            Dim lClientHandler As New FacturaHandler
            Dim lCFDICancelacionListInfo As List(Of FacturaHandler.CfdiStatusInfo)

            Select Case gGeneralConfig.PSECFDIconsultas
                Case ePSECFDI.InvoiceOne
                    lCFDICancelacionListInfo = lClientHandler.InvoiceOneRechazaCancelacion(gGeneralConfig.CFDIEnProduccion, lConfiguracionPacInfo.Usuario, lConfiguracionPacInfo.Password, lCompaniaInfo.RFC, {UUID}, mCertificadoInfo.PfxFile, mCertificadoInfo.PfxPassword)
                Case Else
                    lCFDICancelacionListInfo = lClientHandler.InvoiceOneRechazaCancelacion(gGeneralConfig.CFDIEnProduccion, lConfiguracionPacInfo.Usuario, lConfiguracionPacInfo.Password, lCompaniaInfo.RFC, {UUID}, mCertificadoInfo.PfxFile, mCertificadoInfo.PfxPassword)
            End Select

            lSqlCommandWithTransaction.CommitTransaction()
            lSqlCommandWithTransaction.Dispose()
            lSqlCommandWithTransaction = Nothing

            If lCFDICancelacionListInfo Is Nothing Then
                Return
            End If

            '-+++++++--- CANCELADO DEL CONTRIBUYENTE
            Dim mReceivedComprobanteDAO As New Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO
            Dim IsLoadedGuardata As Boolean = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).ChkifBookExists(CLS_ComprobanteDAO.BookName)

            For Each CFDICancelacionInfo As FacturaHandler.CfdiStatusInfo In lCFDICancelacionListInfo

                Dim IsCancelacionexitosa As String = PROCNASA.Funciones.RemoveSpecialCharacters(CFDICancelacionInfo.EstatusCancelacion.Trim.Replace(" "c, "_"c)).ToUpper

                Dim IsCancelledOn As Boolean = False
                Dim lCancelacionInfo As CLS_FacturasCancelacion_Info 'Variable que guarda la información de la cancelación del CFDI

                ' Read through mCancelacionBAL and saved below through mFacturasCancelacionBAL. As
                ' with acceptance, a request must exist for every returned UUID.
                lCancelacionInfo = mCancelacionBAL.GetCancelacionInfo(CFDICancelacionInfo.UUID)
                ' Both tests use the normalised status. Any other answer only adds a detail,
                ' leaving the request's status as it was.
                If IsCancelacionexitosa = FacturaHandler.ComercioDigitalEstatusCancelacion.RechazoCancelacion Then
                    lCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.RechazoCancelacion
                    lCancelacionInfo.MotivoCancelacion = Motivo
                    lCancelacionInfo.UsuarioEstatus = PROCNASA.GLOBAL.gUsuario.Login
                ElseIf IsCancelacionexitosa = sEstatusCancelacion.PlazoVencido Then
                    IsCancelledOn = True
                    lCancelacionInfo.FechaCancelacion = CFDICancelacionInfo.Fecha
                    lCancelacionInfo.EstatusCancelacion = CLS_ComprobanteInfo.eEstatusCancelacion.PlazoVencido
                    lCancelacionInfo.MotivoCancelacion = Motivo
                    lCancelacionInfo.Estatus = sEstatusCancelacion.Cancelado
                End If


                Dim lDetailInfoBillingPDF As New EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo 'objeto detalle de la factura

                With lDetailInfoBillingPDF
                    .FechaConsulta_ = CFDICancelacionInfo.Fecha 'lfecha de consulta del pdf
                    .Usuario_ = PROCNASA.GLOBAL.gUsuario.Login 'Inicalizamos el usuario
                    .UUID_ = lCancelacionInfo.UUID 'Inicalizamos el UUID
                    .FolioSerie_ = lSerieInfo.Serie 'inicializamos la serie del folio del pdf
                    .FolioNumber_ = CStr(lSerieInfo.NextFolio) 'inicalizamos folio del pdf
                    .PSECFDI_ = ePSECFDI.InvoiceOne
                End With

                If lCancelacionInfo.Details Is Nothing Then lCancelacionInfo.Details = New List(Of EntityObjects.CLS_FacturasCancelacion_Info.DetailsInfo)
                lCancelacionInfo.Details.Add(lDetailInfoBillingPDF)

                mFacturasCancelacionBAL.Save(lCancelacionInfo) 'Envia el estatus de cancelación del CFD

                If IsCancelledOn Then

                    If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.IsAutomaticSending2Guardata Then
                        Dim lComprobanteGuardata As New CLS_ComprobanteInfo With {.UUID = CFDICancelacionInfo.UUID, .AcuseCancelado = CFDICancelacionInfo.AcuseXml, .CancelledOnSAT = CFDICancelacionInfo.Fecha}
                        CancelarEnGuardata(lComprobanteGuardata, gGeneralConfig.IdGuardataProject, False)
                    End If

                    If IsLoadedGuardata Then
                        Dim lComprobante As CLS_ComprobanteInfo = mReceivedComprobanteDAO.GetComprobante(CFDICancelacionInfo.UUID)
                        If lComprobante IsNot Nothing Then
                            Dim lComprobanteBAL As New CLS_TipoComprobanteBAL()
                            Dim lTipoComprobante As CLS_TipoComprobanteInfo = lComprobanteBAL.GetTipoComprobante(lComprobante.OperationType)
                            Call mCFDIBAL.CancelaComprobante(lComprobante, lTipoComprobante.TipoOperacion = TipoOperacion.Pago)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            If lSqlCommandWithTransaction IsNot Nothing Then
                lSqlCommandWithTransaction.RollBackTransaction()
            End If
            Throw New Exception(String.Format("Error al actualizar el estatus de cancelación del CFDI. {0}", ex.Message))
        Finally
            If lSqlCommandWithTransaction IsNot Nothing Then
                lSqlCommandWithTransaction.Dispose()
            End If
        End Try
    End Sub


    'Auto-completa campos vacios en Information Facturak de las solicitudes pendientes para obtener status 16
    Public Sub AutoCompletarInformacionComprobantes()
        ' Fills the issuer, receiver, folio, total and type data on supplier requests that lack an
        ' issuer. It reads first from the gMaestra records of the project given by
        ' IdGuardataProject, then from the received comprobante book. gGeneralConfig must already
        ' be loaded. Requests found in neither source are left unchanged, and EnviarUUID is
        ' cleared even when there is nothing to fill.
        Try
            Dim ldtCancelacioonList As List(Of CLS_FacturasCancelacion_Info) = mFacturasCancelacionBAL.GetCancelacionesPorResponderSinEmisor() 'Obtenemos las cancelaciones...
            Me.EnviarUUID = String.Empty 'inicilizamos el UUID Obtenermos los datos del UUID en base a los datos alamcenados en Cat_Maestra 
            If ldtCancelacioonList IsNot Nothing AndAlso ldtCancelacioonList.Count > 0 Then
                Dim lReceivedComprobanteDAO As New Satelites.Facturak.DataLayer.CLS_ReceivedComprobanteDAO

                'Obtenemos la conexion externa si se definió
                Dim lConnectionString As String = GetProjectConnectionString(gGeneralConfig.IdGuardataProject)
                ' The gMaestra BAL works on the project connection returned on the line above;
                ' that local variable shadows the lConnectionString field.
                Dim lgMaestroBAL As New Business.CLS_gMaestraBAL With {.ConnectionString = lConnectionString}
                Dim lIsLoadedGuardata As Boolean
                Dim lIsLoadedRecepcionDePagos As Boolean
                ' The first existence check runs before ConnectionString is switched. The received
                ' comprobante book is therefore checked on the default connection, and the
                ' payment-reception book on the project connection.
                With New CoreFoundation.eBook.BusinessLayer.CLS_Book
                    lIsLoadedGuardata = .ChkifBookExists(CLS_ComprobanteDAO.BookName)
                    .ConnectionString = lConnectionString
                    lIsLoadedRecepcionDePagos = .ChkifBookExists(CLS_RecepcionPagosDAO.BookName)
                End With
                Dim lComprobanteInfo As CLS_ComprobanteInfo
                Dim lgMaestraInfo As Entity.CLS_gMaestraInfo
                For Each ldrCancelacionInfo As CLS_FacturasCancelacion_Info In ldtCancelacioonList
                    If lIsLoadedRecepcionDePagos Then
                        ' The project connection is given to the lookup explicitly as well as
                        ' through the BAL's ConnectionString.
                        lgMaestraInfo = lgMaestroBAL.GetEntityObjectsByUUID(ldrCancelacionInfo.UUID, lConnectionString)
                        If lgMaestraInfo IsNot Nothing Then
                            With ldrCancelacionInfo
                                ' The type becomes the first letter of the project record's type,
                                ' upper-cased; an empty type text makes Substring throw, which
                                ' ends the whole method.
                                .TipoComprobante = lgMaestraInfo.TipoComprobante.ToString.Substring(0, 1).ToUpper
                                .FechaEmision = lgMaestraInfo.FechaFacturacion
                                .RFCEmisor = lgMaestraInfo.RFCEmisor
                                .RFCReceptor = lgMaestraInfo.RFCReceptor
                                .FolioNumber = lgMaestraInfo.Folio
                                .FolioSerie = lgMaestraInfo.Serie
                                .Total = lgMaestraInfo.Total
                                .EmisorRazonSocial = lgMaestraInfo.RazonSocialEmisor
                                .ReceptorRazonSocial = lgMaestraInfo.RazonSocialReceptor
                                ' The Ids are zeroed because the data comes from the project
                                ' record, not from a local comprobante or operation.
                                .ComprobanteId = 0
                                .ComprobanteBookId = 0
                                .OperacionId = 0
                                .OperacionBookId = 0
                            End With
                            mFacturasCancelacionBAL.Save(ldrCancelacionInfo)
                            ' Continue For keeps the received comprobante book from overwriting
                            ' data already taken from the project record.
                            Continue For
                        End If
                    End If
                    If lIsLoadedGuardata Then
                        lComprobanteInfo = lReceivedComprobanteDAO.GetComprobante(ldrCancelacionInfo.UUID)
                        If lComprobanteInfo IsNot Nothing Then
                            With ldrCancelacionInfo
                                ' The operation type is mapped to a TypeCFD and the first letter
                                ' of its member name is kept; for example, TypeCFD.Ingreso gives
                                ' "I".
                                .TipoComprobante = CType(mCFDIDAO.GetCFDTypeByOperType(lComprobanteInfo.OperationType), TypeCFD).ToString.Substring(0, 1)
                                .FechaEmision = lComprobanteInfo.InvoiceDate
                                .RFCEmisor = CStr(lComprobanteInfo.EmisorRFC)
                                .RFCReceptor = lComprobanteInfo.ReceptorRfc
                                .FolioNumber = lComprobanteInfo.FolioNumber
                                .FolioSerie = lComprobanteInfo.FolioSeries
                                .Total = CDbl(lComprobanteInfo.Total)
                                .ComprobanteId = lComprobanteInfo.Id
                                .ComprobanteBookId = lComprobanteInfo.ComprobanteBookId
                                .OperacionId = lComprobanteInfo.OperationId
                                .OperacionBookId = lComprobanteInfo.OperationBookId
                                .EmisorRazonSocial = CStr(lComprobanteInfo.EmisorName)
                                .ReceptorRazonSocial = lComprobanteInfo.ReceptorName
                            End With
                            mFacturasCancelacionBAL.Save(ldrCancelacionInfo)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("{0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Cancels the UUID through the late-bound Interface2Guardata, but only when its runtime type
    ''' name is exactly CLS_Guardata. Otherwise, and for an empty UUID, it returns with both ByRef
    ''' flags unchanged. A satellite alert for the project connection aborts the call and uses the
    ''' alert text as the error.
    ''' </summary>
    Public Sub CancelarEnGuardata(UUID As String, IdGuardataProject As Integer, ByRef IsInGuardata As Boolean, ByRef IsCancelledInGuardata As Boolean)
        Try
            If Me.Interface2Guardata IsNot Nothing AndAlso Interface2Guardata.GetType.Name = "CLS_Guardata" Then
                Dim lConnectionStringGuardata As String = GetProjectConnectionString(IdGuardataProject)
                Dim lSatelliteAlertMessage As String = GetSatelliteAlert(lConnectionStringGuardata, "Guardata")

                If lSatelliteAlertMessage IsNot Nothing Then
                    Throw New Exception(lSatelliteAlertMessage)
                End If

                If Not String.IsNullOrEmpty(UUID) Then
                    Try
                        Dim i As Integer = 0
                        ' CancelaCFDI returns a Hashtable of failures: any key at all means
                        ' failure, and the message is the entry stored under this UUID. Both flags
                        ' become True only when it returns Nothing or an empty table.
                        Dim retValues As Collections.Hashtable = CType(Interface2Guardata.CancelaCFDI(UUID, lConnectionStringGuardata, Nothing, "sql_server", i), Collections.Hashtable)
                        If Not retValues Is Nothing AndAlso retValues.Keys.Count > 0 Then Throw New Exception(CStr(retValues(UUID)))
                        IsInGuardata = True
                        IsCancelledInGuardata = True
                    Catch ex As Exception
                        Throw New Exception(ex.Message)
                    End Try
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("No se pudo cancelar el comprobante en el proyecto de Guardata. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Marks the project's gMaestra record for ComprobanteInfo.UUID as cancelled, copying
    ''' AcuseCancelado and CancelledOnSAT into it. It reports the outcome through ComprobanteInfo's
    ''' IsCancelledInGuardata and IsInGuardata flags. Every call to this overload in this class
    ''' passes ThrowException False, so any error is swallowed and the flags keep their earlier
    ''' values.
    ''' </summary>
    Public Shared Sub CancelarEnGuardata(ByRef ComprobanteInfo As CLS_ComprobanteInfo, IdGuardataProject As Integer, Optional ByVal ThrowException As Boolean = True)
        Try
            Dim lConnectionStringGuardata As String = GetProjectConnectionString(IdGuardataProject)
            Dim lSatelliteAlertMessage As String = GetSatelliteAlert(lConnectionStringGuardata, "Guardata")

            If lSatelliteAlertMessage IsNot Nothing Then
                Throw New Exception(lSatelliteAlertMessage)
            End If

            Dim lgMaestroBAL As New Business.CLS_gMaestraBAL With {.ConnectionString = lConnectionStringGuardata}
            Dim lEntityObject As Entity.CLS_gMaestraInfo = lgMaestroBAL.GetEntityObjectsByUUID(ComprobanteInfo.UUID)
            ' A record with ID zero or below counts as absent, and both flags are set to False.
            If lEntityObject IsNot Nothing AndAlso lEntityObject.ID > 0 Then
                lEntityObject.Cancelado = True
                lEntityObject.Informacion = "Cancelado"
                lEntityObject.AcuseCancelado = ComprobanteInfo.AcuseCancelado
                ' IsCancelledInGuardata is True when Save reports more than zero. The
                ' status-change date is set afterwards and written by a separate call, so it is
                ' updated even when Save reported zero.
                ComprobanteInfo.IsCancelledInGuardata = lgMaestroBAL.Save(lEntityObject, Nothing, Nothing) > 0
                lEntityObject.FechaCambioEstatus = ComprobanteInfo.CancelledOnSAT
                lgMaestroBAL.ActualizarFechaCambioEstatus(lEntityObject)
            Else
                ComprobanteInfo.IsInGuardata = False
                ComprobanteInfo.IsCancelledInGuardata = False
            End If
        Catch ex As Exception
            If ThrowException Then Throw New Exception(String.Format("No se pudo cancelar el comprobante en el proyecto de Guardata. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Finds the operation for the series and folio number. A blank result or the FACTURA_CANCELADA
    ''' marker skips the rest. Whenever it does not throw, the method returns String.Empty, which
    ''' the polling loop reads as success; any exception comes back wrapped with a prefix and is
    ''' logged by the loop.
    ''' </summary>
    Public Function ContabilizarCancelacion(FolioSerie As String, FolioNumber As String) As String
        Try
            Dim lFolioNumberResult As String = Nothing
            Dim lSerieInfo As CLS_SerieInfo = Me.mSerieBAL.GetSeriesBySerie(FolioSerie)
            lFolioNumberResult = mOperacionBAL.GetOperacionByFolioNumber(lSerieInfo, FolioNumber)
            If Not String.IsNullOrWhiteSpace(lFolioNumberResult) Then
                If lFolioNumberResult <> "FACTURA_CANCELADA" Then
                    Dim lTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim lTipoComprobanteInfo As CLS_TipoComprobanteInfo = lTipoComprobanteBAL.GetTipoComprobante(CType(lSerieInfo.OperationType, Integer))
                    If gGeneralConfig.idCxCProcesoDeContabilizacion = 0 Then
                        If lTipoComprobanteInfo IsNot Nothing Then
                            Select Case lTipoComprobanteInfo.TipoCfd
                                Case TypeCFD.Ingreso
                                Case Else
                            End Select
                        End If
                    Else
                        Select Case gGeneralConfig.idCxCProcesoDeContabilizacion
                            Case Else
                        End Select
                    End If
                End If
            End If

            Return String.Empty
        Catch ex As Exception
            Throw New Exception(String.Format("Error al contabilizar el CFD. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Sends the cancellation acknowledgement through InvoiceFunctions.SendMail. A Nothing
    ''' comprobante, or one whose Id is not above zero, returns Nothing, which the polling loop
    ''' ignores. An empty AcuseCancelado returns a notice that mail waits for the SAT cancellation.
    ''' Otherwise the text says whether SendMail returned a count above zero.
    ''' </summary>
    Public Function EnviarAcuse(ComprobanteInfo As CLS_ComprobanteInfo) As String
        Try
            If ComprobanteInfo IsNot Nothing AndAlso ComprobanteInfo.Id > 0 Then
                ' IsDBNull catches a DBNull acknowledgement. A Nothing value passes through and
                ' compares equal to String.Empty below, since Visual Basic treats Nothing and an
                ' empty string as equal.
                Dim AcuseCancelado As String = If(IsDBNull(ComprobanteInfo.AcuseCancelado), String.Empty, ComprobanteInfo.AcuseCancelado)
                If AcuseCancelado <> String.Empty Then
                    Dim sentEmail As Integer = InvoiceFunctions.SendMail(ComprobanteInfo)
                    If sentEmail > 0 Then
                        Return "Se envió el correo al cliente con éxito."
                    Else
                        Return "No se pudo enviar el correo al cliente."
                    End If
                Else
                    Return "No puede enviarse el correo hasta que sea cancelado en el SAT."
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al enviar el envío del acuse de cancelación del comprobante. {0}", ex.Message))
        End Try
    End Function

    'Notifica a todas las direcciones de correo establecidas en config 99
    Public Function NotificarAdministrador(Mensajes As List(Of String)) As Boolean
        ' Mails the joined log lines to every valid administrator address, with the lines attached
        ' as a file. It throws when there are no messages, when the SMTP server, port, login or
        ' password is missing, when no address survives validation, or when the
        ' ConsultaCancelacionFacturas template is absent. The template body is sent unchanged; the
        ' log text travels only in the attachment.
        Try
            'Validamos que el parámetro de los mensajes no venga vacío...
            If Mensajes Is Nothing OrElse Mensajes.Count <= 0 Then
                Throw New Exception("No hay mensajes que enviar al correo de administración.")
            End If

            'Obtenemos la configuración de Estuder...
            Dim lEstuderConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()
            If (lEstuderConfigurationInfo Is Nothing) Then
                Throw New Exception("Error al tratar de obtener la configuración de Estuder Plus.")
            End If
            ' All four SMTP settings are required and the port must be positive; each notification
            ' method below repeats this same check.
            If String.IsNullOrWhiteSpace(lEstuderConfigurationInfo.SmtpServer) OrElse lEstuderConfigurationInfo.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(lEstuderConfigurationInfo.SmtpLogin) OrElse String.IsNullOrWhiteSpace(lEstuderConfigurationInfo.SmtpPass) Then
                Throw New Exception("Debe establecer la configuración de correo electrónico del negocio. Por favor, abre Estuder y completa la configuración antes de continuar.")
            End If

            'Obtenemos la lista de direcciones de correo del adminstrador...
            Dim addressList As New List(Of String)
            Dim strList() As String = lEstuderConfigurationInfo.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            Dim txtSingleEmail As String
            For index As Integer = 0 To strList.Length - 1
                txtSingleEmail = strList(index)
                If Not String.IsNullOrWhiteSpace(txtSingleEmail) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(txtSingleEmail) Then
                        addressList.Add(txtSingleEmail)
                    End If
                End If
            Next
            If addressList.Count <= 0 Then
                Throw New Exception("No se encontraron direcciones de correo del adminstrador. Por favor, contacte al servicio a clientes para que puedan solicitar al administrador de red configurar el correo del administrador.")
            End If

            'Obtenemos el template para el correo ...
            Dim lEmailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()).GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
            If lEmailTemplate Is Nothing Then
                Throw New Exception(String.Format("No se pudo obtener la plantilla '{0}'.", EmailTemplateNames.ConsultaCancelacionFacturas))
            End If

            '++++++++++++++++++++++++++++
            '+++ Obtenemos el mensaje +++
            '++++++++++++++++++++++++++++
            Dim lLogContent As String = String.Empty
            ' A line break is added before each message once content exists. ["a", "", "b"]
            ' becomes "a", CRLF, CRLF, "b", while blank messages at the start add nothing.
            For Each lMessage As String In Mensajes
                If Not String.IsNullOrWhiteSpace(lLogContent) Then
                    lLogContent &= Chr(13) & Chr(10) 'salto de linea
                End If
                If Not String.IsNullOrWhiteSpace(lMessage) Then
                    lLogContent &= lMessage
                End If
            Next

            'Create the attachments
            Dim lEmailAttachmentList As New List(Of String)
            'De Consulta
            If Not String.IsNullOrWhiteSpace(lLogContent) Then
                ' The Logs folder sits under the process's current directory, so its location
                ' depends on how the program was started.
                Dim lLogFolderName As String = IO.Path.Combine(Environment.CurrentDirectory, "Logs")
                If Not IO.Directory.Exists(lLogFolderName) Then
                    IO.Directory.CreateDirectory(lLogFolderName)
                End If
                'Creamos el archivo...
                lLogFolderName = IO.Path.Combine(lLogFolderName, "CancelacionDeFacturas.log")
                ' The file text starts with the date and time in the program's short date and long
                ' time formats, followed by a line break and the joined messages.
                lLogContent = String.Format("{0}{1}{2}",
                                            Date.Now.ToString(PROCNASA.GLOBAL.gShortDateFormat & " " & PROCNASA.GLOBAL.gLongTimeFormat),
                                            Chr(13) & Chr(10),
                                            lLogContent)

                ' WriteAllText overwrites the file, so each notification carries only this call's
                ' messages.
                IO.File.WriteAllText(lLogFolderName, lLogContent)
                lEmailAttachmentList.Add(lLogFolderName)
            End If

            'Creacion del correo
            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(lEstuderConfigurationInfo.SmtpServer, lEstuderConfigurationInfo.SmtpPort, lEstuderConfigurationInfo.SmtpLogin, lEstuderConfigurationInfo.SmtpPass, lEmailTemplate.EmailSender, lEmailTemplate.DisplayName, addressList, lEmailTemplate.Subject, lEmailTemplate.Body, False, True, lEmailAttachmentList, lEstuderConfigurationInfo.SmtpSSL)

            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de notificar al administrador del sistema. {0}", ex.Message))
        End Try
    End Function

    'Envio de errores el correo desde la funcion general de Emitidas a recibidas
    Public Function NotificarErrorAdministrador(Message As String) As Boolean
        ' Mails one error text to the administrator addresses; a Nothing or empty Message returns
        ' False without sending. Only the sender, display name and subject come from the
        ' ConsultaCancelacionFacturas template. The body is built here from the current time and
        ' the message.
        Try
            'validamos que el parámetro del mensaje no venga vacío...
            If String.IsNullOrEmpty(Message) Then
                Return False
            End If

            'Obtenemos la configuracion de Estuder
            Dim configEstuder As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()

            If (configEstuder Is Nothing) Then
                Throw New Exception("Error al tratar de obtener la configuración de Estuder Plus.")
            End If

            If String.IsNullOrWhiteSpace(configEstuder.SmtpServer) OrElse configEstuder.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(configEstuder.SmtpLogin) OrElse String.IsNullOrWhiteSpace(configEstuder.SmtpPass) Then
                Throw New Exception("Debe establecer la configuración de correo electrónico del negocio. Por favor, abre Estuder y completa la configuración antes de continuar.")
            End If

            'Obtenemos la lista de direcciones de correo del administrador...
            Dim addressList As New List(Of String)
            Dim strList() As String = configEstuder.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            Dim txtSingleEmail As String

            For index As Integer = 0 To strList.Length - 1
                txtSingleEmail = strList(index)
                If Not String.IsNullOrWhiteSpace(txtSingleEmail) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(txtSingleEmail) Then
                        addressList.Add(txtSingleEmail)
                    End If
                End If
            Next

            If addressList.Count <= 0 Then
                Throw New Exception("No se encontraron direcciones de correo del adminstrador. Por favor, contacte al servicio a clientes para que puedan solicitar al administrador de red configurar el correo del administrador.")
            End If

            ' Obtenemos el template para el correo
            Dim EmailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo =
                    New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
            If EmailTemplate Is Nothing Then
                Throw New Exception(String.Format("No se pudo obtener la plantilla '{0}'.",
                                                  EmailTemplateNames.ConsultaCancelacionFacturas))
            End If

            ' Creamos el cuerpo final del correo
            Dim FinalBody As New System.Text.StringBuilder
            ' The body always contains these two labelled lines, so once validation passes the
            ' mail is sent and True is returned.
            FinalBody.AppendFormat("Notificación Generada: {0}<br />", DateTime.Now.ToString("G"))
            FinalBody.AppendFormat("Notificación del mensaje: {0}<br />", Message)

            'Enviamos el correo...
            If Not String.IsNullOrEmpty(FinalBody.ToString()) Then
                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(configEstuder.SmtpServer, configEstuder.SmtpPort, configEstuder.SmtpLogin, configEstuder.SmtpPass, EmailTemplate.EmailSender, EmailTemplate.DisplayName,
                                                                  addressList, EmailTemplate.Subject, FinalBody.ToString(), False, True, Nothing,
                                                                  configEstuder.SmtpSSL)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de notificar al administrador del sistema. {0}", ex.Message))
        End Try
    End Function


    'Notifica el resumen de cancelaciones al administrador
    Public Function NotificarResumenCancelacionAdministrador(dt As DataTable) As Boolean
        ' Mails the summary table of dt to the administrator addresses, using the
        ' PlantillaDeCorreoConDiseñoConsulta template with its placeholders filled. Call it on the
        ' same instance right after a consult method, because the {RAZON_SOCIAL} heading depends
        ' on whether LastConsultedUUIDs has entries.
        Try
            'Obtenemos la configuración de Estuder...
            Dim lEstuderConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()
            If (lEstuderConfigurationInfo Is Nothing) Then
                Throw New Exception("Error al tratar de obtener la configuración de Estuder Plus.")
            End If
            If String.IsNullOrWhiteSpace(lEstuderConfigurationInfo.SmtpServer) OrElse lEstuderConfigurationInfo.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(lEstuderConfigurationInfo.SmtpLogin) OrElse String.IsNullOrWhiteSpace(lEstuderConfigurationInfo.SmtpPass) Then
                Throw New Exception("Debe establecer la configuración de correo electrónico del negocio. Por favor, abre Estuder y completa la configuración antes de continuar.")
            End If

            'Obtenemos la lista de direcciones de correo del adminstrador...
            Dim addressList As New List(Of String)
            Dim strList() As String = lEstuderConfigurationInfo.AdministratorEmail.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            Dim txtSingleEmail As String
            For index As Integer = 0 To strList.Length - 1
                txtSingleEmail = strList(index)
                If Not String.IsNullOrWhiteSpace(txtSingleEmail) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(txtSingleEmail) Then
                        addressList.Add(txtSingleEmail)
                    End If
                End If
            Next
            If addressList.Count <= 0 Then
                Throw New Exception("No se encontraron direcciones de correo del adminstrador. Por favor, contacte al servicio a clientes para que puedan solicitar al administrador de red configurar el correo del administrador.")
            End If

            'Obtenemos el template para el correo ...
            Dim lEmailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()).GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta)
            If lEmailTemplate Is Nothing Then
                Throw New Exception(String.Format("No se pudo obtener la plantilla '{0}'.", EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta))
            End If

            Dim lCompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim rRazonSocial As String = String.Empty
            Dim rNombreUsuario As Object = ""

            If LastConsultedUUIDs IsNot Nothing AndAlso LastConsultedUUIDs.Count > 0 Then
                rRazonSocial = "Respuestas Pendientes de Clientes: Lista parcial de los UUIDs enviados y recibidos"
            Else
                rRazonSocial = "Listado de Facturas Canceladas"
            End If

            ' The replacements change only the template object in memory; nothing here saves it
            ' back. {NOMBRE_USUARIO} receives an empty string, and {POR_QUIEN} the company's
            ' RazonSocial read through a new CLS_CompaniaBAL instance.
            lEmailTemplate.Body = lEmailTemplate.Body.Replace("{POR_QUIEN}", lCompaniaBAL.GetCompaniaInfo.RazonSocial)
            lEmailTemplate.Body = lEmailTemplate.Body.Replace("{FECHA_ACTUAL}", FormatDateTime(Date.Now, DateFormat.LongDate))
            lEmailTemplate.Body = lEmailTemplate.Body.Replace("{NOMBRE_USUARIO}", CStr(rNombreUsuario))
            lEmailTemplate.Body = lEmailTemplate.Body.Replace("{HORA_ACTUAL}", Date.Now.ToLongTimeString)
            lEmailTemplate.Body = lEmailTemplate.Body.Replace("{RAZON_SOCIAL}", rRazonSocial)
            ' GetPlantilla throws when dt lacks a required column, and that failure surfaces as
            ' the wrapped notification error.
            lEmailTemplate.Body = lEmailTemplate.Body.Replace("{TABLA_TIMBRES}", GetPlantilla(dt))

            If Not String.IsNullOrEmpty(lEmailTemplate.Body) Then
                ' The body is sent as the replacements left it; an empty template body returns
                ' False without sending.
                PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(lEstuderConfigurationInfo.SmtpServer, lEstuderConfigurationInfo.SmtpPort, lEstuderConfigurationInfo.SmtpLogin, lEstuderConfigurationInfo.SmtpPass, lEmailTemplate.EmailSender, lEmailTemplate.DisplayName, addressList, lEmailTemplate.Subject, lEmailTemplate.Body, False, True, Nothing, lEstuderConfigurationInfo.SmtpSSL)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de notificar al administrador del sistema. {0}", ex.Message))
        End Try
    End Function

    'Envio de Respuestas pendientes por responder su autorizacion de cancelacion
    Public Function NotificarRespuestaAProveedor(ByVal CancelacionInfo As CLS_FacturasCancelacion_Info, IsDecline As Boolean, ByVal Comments As String) As Boolean
        ' Mails the supplier the acceptance or rejection template, chosen by IsDecline, for one
        ' request, sending to every valid address in EmailEmisor. It throws when the request is
        ' Nothing, when the SMTP settings are incomplete, when no valid address remains, or when
        ' the template is missing.
        Try
            If CancelacionInfo Is Nothing Then
                Throw New Exception("No hay mensajes que enviar al correo de administración.")
            End If

            'Obtenemos la configuracion de Estuder
            Dim configEstuder As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()

            If (configEstuder Is Nothing) Then
                Throw New Exception("Error al tratar de obtener la configuración de Estuder Plus.")
            End If

            If String.IsNullOrWhiteSpace(configEstuder.SmtpServer) OrElse configEstuder.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(configEstuder.SmtpLogin) OrElse String.IsNullOrWhiteSpace(configEstuder.SmtpPass) Then
                Throw New Exception("Debe establecer la configuración de correo electrónico del negocio. Por favor, abre Estuder y completa la configuración antes de continuar.")
            End If

            'Obtenemos la lista de direcciones de correo del emisor...
            Dim lCTYPIDList As New List(Of String)
            ' EmailEmisor is split and filtered the same way as the administrator list; a Nothing
            ' value throws at Split.
            Dim lCTYPIDTempList() As String = CancelacionInfo.EmailEmisor.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            Dim lsCTYPID As String

            For index As Integer = 0 To lCTYPIDTempList.Length - 1
                lsCTYPID = lCTYPIDTempList(index)
                If Not String.IsNullOrWhiteSpace(lsCTYPID) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(lsCTYPID) Then
                        lCTYPIDList.Add(lsCTYPID)
                    End If
                End If
            Next

            If lCTYPIDList.Count <= 0 Then
                Throw New Exception("No se encontraron direcciones de correo. Por favor, contacte al servicio a clientes para que puedan solicitar al administrador de red configurar la razón social.")
            End If

            ' Obtenemos el template para el correo
            Dim EmailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo =
                   New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate(If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor))
            If EmailTemplate Is Nothing Then
                Throw New Exception(String.Format("No se pudo obtener la plantilla '{0}'.",
                                                  If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor)))
            End If

            EmailTemplate.Body = EmailTemplate.Body.Replace("{UUID}", CancelacionInfo.UUID)
            EmailTemplate.Body = EmailTemplate.Body.Replace("{RFC_EMISOR}", CancelacionInfo.RFCEmisor)
            EmailTemplate.Body = EmailTemplate.Body.Replace("{RFC_RECEPTOR}", CancelacionInfo.RFCReceptor)
            ' FechaEmision and FechaCancelacion are passed directly to Replace, so they appear in
            ' whatever text form their values convert to under the current culture.
            EmailTemplate.Body = EmailTemplate.Body.Replace("{FECHA_EMISION}", CancelacionInfo.FechaEmision)
            EmailTemplate.Body = EmailTemplate.Body.Replace("{TOTAL}", CancelacionInfo.Total.ToString("C2"))
            EmailTemplate.Body = EmailTemplate.Body.Replace("{FECHA_CANCELACION}", CancelacionInfo.FechaCancelacion)
            ' A Nothing Comments removes the {COMMENTS} placeholder, because String.Replace
            ' deletes the matches when the new value is null.
            EmailTemplate.Body = EmailTemplate.Body.Replace("{COMMENTS}", Comments)

            'Asigna parámetros de cabecera de correo
            EmailTemplate.Subject = EmailTemplate.Subject.Replace("{RFC_RECEPTOR}", CancelacionInfo.RFCReceptor)

            'Enviamos el correo...
            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(configEstuder.SmtpServer, configEstuder.SmtpPort, configEstuder.SmtpLogin, configEstuder.SmtpPass,
                                   EmailTemplate.EmailSender, EmailTemplate.DisplayName, lCTYPIDList,
                                   EmailTemplate.Subject, EmailTemplate.Body, False, True, Nothing,
                                   configEstuder.SmtpSSL)
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de notificar al administrador del sistema. {0}", ex.Message))
        End Try
    End Function

    'Envio de Respuestas pendientes por responder su autorizacion de cancelacion, Envío de correo apartir de la plantilla de respuestas pendientes por responder a proveedores
    Public Function NotificarRespuestaAProveedorPlantilla(ByVal CancelacionInfo As CLS_FacturasCancelacion_Info, IsDecline As Boolean, ByVal Comments As String) As Boolean
        ' Uses the same recipients and checks as NotificarRespuestaAProveedor, but with the
        ' designed acceptance or rejection template and {TABLA_TIMBRES} filled by
        ' GetPlantillaCancelacion. The default bodies VerifyMailTemplate stores for these two
        ' templates contain none of the placeholders replaced here, so the replacements only
        ' matter for templates edited to include them.
        Try
            ' The value placed in {NOMBRE_USUARIO}; it is always this fixed text.
            Dim lNombreCliente As Object = "Cliente default"
            If CancelacionInfo Is Nothing Then
                Throw New Exception("No hay mensajes que enviar al correo de administración.")
            End If

            'Obtenemos la configuracion de Estuder
            Dim configEstuder As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = New CoreFoundation.Estuder.DataLayer.CLS_CONFIG99().GetConfig()

            If (configEstuder Is Nothing) Then
                Throw New Exception("Error al tratar de obtener la configuración de Estuder Plus.")
            End If

            If String.IsNullOrWhiteSpace(configEstuder.SmtpServer) OrElse configEstuder.SmtpPort <= 0 OrElse String.IsNullOrWhiteSpace(configEstuder.SmtpLogin) OrElse String.IsNullOrWhiteSpace(configEstuder.SmtpPass) Then
                Throw New Exception("Debe establecer la configuración de correo electrónico del negocio. Por favor, abre Estuder y completa la configuración antes de continuar.")
            End If

            'Obtenemos la lista de direcciones de correo del emisor...
            Dim lCTYPIDList As New List(Of String)
            Dim lCTYPIDTempList() As String = CancelacionInfo.EmailEmisor.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            Dim lsCTYPID As String

            For index As Integer = 0 To lCTYPIDTempList.Length - 1
                lsCTYPID = lCTYPIDTempList(index)
                If Not String.IsNullOrWhiteSpace(lsCTYPID) Then
                    If PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(lsCTYPID) Then
                        lCTYPIDList.Add(lsCTYPID)
                    End If
                End If
            Next

            If lCTYPIDList.Count <= 0 Then
                Throw New Exception("No se encontraron direcciones de correo. Por favor, contacte al servicio a clientes para que puedan solicitar al administrador de red configurar la razón social.")
            End If

            ' Obtenemos el template para el correo
            Dim EmailTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo =
                   New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate().GetEmailTemplate(If(IsDecline, EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo, EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion))
            If EmailTemplate Is Nothing Then
                Throw New Exception(String.Format("No se pudo obtener la plantilla '{0}'.",
                                                  If(IsDecline, EmailTemplateNames.RechazarCancelacionDeProveedor, EmailTemplateNames.AceptarCancelacionDeProveedor)))
            End If

            Dim lCompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

            EmailTemplate.Body = EmailTemplate.Body.Replace("{POR_QUIEN}", lCompaniaBAL.GetCompaniaInfo.RazonSocial)
            EmailTemplate.Body = EmailTemplate.Body.Replace("{FECHA_ACTUAL}", FormatDateTime(Date.Now, DateFormat.LongDate))
            EmailTemplate.Body = EmailTemplate.Body.Replace("{NOMBRE_USUARIO}", CStr(lNombreCliente))
            EmailTemplate.Body = EmailTemplate.Body.Replace("{HORA_ACTUAL}", Date.Now.ToLongTimeString)
            EmailTemplate.Body = EmailTemplate.Body.Replace("{TABLA_TIMBRES}", GetPlantillaCancelacion(CancelacionInfo))

            EmailTemplate.Body = EmailTemplate.Body.Replace("{COMMENTS}", Comments)

            'Enviamos el correo...
            PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(configEstuder.SmtpServer, configEstuder.SmtpPort, configEstuder.SmtpLogin, configEstuder.SmtpPass, EmailTemplate.EmailSender, EmailTemplate.DisplayName, lCTYPIDList, EmailTemplate.Subject, EmailTemplate.Body, False, True, Nothing, configEstuder.SmtpSSL)
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("Error al tratar de notificar al administrador del sistema. {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Creates each of the seven required mail templates whose name is not yet in the template
    ''' book. An existing template is never overwritten, so changing a default body here has no
    ''' effect where that template already exists. All seven share the same sender and display name.
    ''' </summary>
    Public Shared Sub VerifyMailTemplate()
        Try
            Dim lEmailtemplateBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
            Dim lTemplate As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = lEmailtemplateBAL.GetEmailTemplate(EmailTemplateNames.ConsultaCancelacionFacturas)
            If lTemplate Is Nothing Then
                lTemplate = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                lTemplate.Name = EmailTemplateNames.ConsultaCancelacionFacturas
                lTemplate.EmailSender = "finkok@nasaminetra.com.mx"
                lTemplate.DisplayName = "CFDPro"
                lTemplate.Subject = "Consulta de cancelación de facturas"
                lTemplate.Body = "Se consultaron las facturas canceladas de clientes receptores de nuestros comprobantes fiscales. Se encontraron las siguientes facturas canceladas..."
                lEmailtemplateBAL.Save(lTemplate)
            End If

            lTemplate = lEmailtemplateBAL.GetEmailTemplate(EmailTemplateNames.SolicitudCancelacionFacturas)
            If lTemplate Is Nothing Then
                lTemplate = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                lTemplate.Name = EmailTemplateNames.SolicitudCancelacionFacturas
                lTemplate.EmailSender = "finkok@nasaminetra.com.mx"
                lTemplate.DisplayName = "CFDPro"
                lTemplate.Subject = "Solicitud de cancelación de facturas"
                lTemplate.Body = "Se generaron las siguientes solicitudes de cancelación para las siguientes facturas..."
                lEmailtemplateBAL.Save(lTemplate)
            End If

            lTemplate = lEmailtemplateBAL.GetEmailTemplate(EmailTemplateNames.AceptarCancelacionDeProveedor)
            If lTemplate Is Nothing Then
                lTemplate = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                lTemplate.Name = EmailTemplateNames.AceptarCancelacionDeProveedor
                lTemplate.EmailSender = "finkok@nasaminetra.com.mx"
                lTemplate.DisplayName = "CFDPro"
                lTemplate.Subject = "Proveedor aceptó la solicitud de cancelación."
                Dim strBody As String
                strBody = "<td valign='center' style='padding:10px;color:#000000;text-align:left;'> Su solicitud de cancelación ha sido enviada, esperando la respuesta de su cliente final</td>"
                strBody += "      </tr>"
                strBody += "    </table>"
                strBody += "  </td>"
                strBody += "     </tr>  "
                strBody += "        </tbody></table>   "
                strBody += "   </td>"
                strBody += "    </tr>        "
                strBody += " </tbody></table>  "
                lTemplate.Body = strBody
                lEmailtemplateBAL.Save(lTemplate)
            End If

            lTemplate = lEmailtemplateBAL.GetEmailTemplate(EmailTemplateNames.RechazarCancelacionDeProveedor)
            If lTemplate Is Nothing Then
                lTemplate = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                lTemplate.Name = EmailTemplateNames.RechazarCancelacionDeProveedor
                lTemplate.EmailSender = "finkok@nasaminetra.com.mx"
                lTemplate.DisplayName = "CFDPro"
                lTemplate.Subject = "Proveedor rechazó la solicitud de cancelación."
                Dim strBody As String = "<td valign='center' style='padding:10px;color:#000000;text-align:left;'><p>El cliente no autorizó la Solicitud de Cancelación de CFD.</p><p>Si usted no está de acuerdo con la decisión puede simular la Solicitud de Cancelación ante el Servicio de Administración Tributaria.</p>"
                strBody &= "      </tr>"
                strBody &= "    </table>"
                strBody &= "  </td>"
                strBody &= "     </tr>  "
                strBody &= "        </tbody></table>   "
                strBody &= "</td>"
                strBody &= "    </tr>        "
                strBody &= " </tbody></table>  "
                lTemplate.Body = strBody
                lEmailtemplateBAL.Save(lTemplate)
            End If

            lTemplate = lEmailtemplateBAL.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta)
            If lTemplate Is Nothing Then
                lTemplate = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                lTemplate.Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoConsulta
                lTemplate.EmailSender = "finkok@nasaminetra.com.mx"
                lTemplate.DisplayName = "CFDPro"
                lTemplate.Subject = "Consulta de cancelación de facturas"
                ' This default body carries the {RAZON_SOCIAL}, {FECHA_ACTUAL}, {NOMBRE_USUARIO},
                ' {HORA_ACTUAL} and {TABLA_TIMBRES} placeholders that
                ' NotificarResumenCancelacionAdministrador fills. It has no {POR_QUIEN}, so that
                ' replacement does nothing with this body.
                lTemplate.Body = "Clientes: Lista parcial de los UUIDs enviados y recibidos." & "<br/>" &
                                 "{RAZON_SOCIAL}" & ", el día {FECHA_ACTUAL}, con el usuario {NOMBRE_USUARIO}" & "<br/>" &
                                 "Le enviamos a las {HORA_ACTUAL} la lista de clientes y su respectivo estatus de cancelación de sus facturas, les notificamos que se registran en el sistema con anterioridad." & "<br/><br/>" &
                                 "{TABLA_TIMBRES}" & "<br/><br/>" &
                                 "Por nuestra parte se aceptaron el/los uuid(s) solicitados y se atenderán sus requerimientos en el proceso."
                lEmailtemplateBAL.Save(lTemplate)
            End If

            lTemplate = lEmailtemplateBAL.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion)
            If lTemplate Is Nothing Then
                lTemplate = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                lTemplate.Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoAceptacion
                lTemplate.EmailSender = "finkok@nasaminetra.com.mx"
                lTemplate.DisplayName = "CFDPro"
                lTemplate.Subject = "Proveedor aceptó la solicitud de cancelación."
                lTemplate.Body = "El cliente aceptó la Solicitud de Cancelación del CFDI.<br/>" &
                                 "Su solicidud será enviada al Servicio de Administración Tributaria."
                lEmailtemplateBAL.Save(lTemplate)
            End If

            lTemplate = lEmailtemplateBAL.GetEmailTemplate(EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo)
            If lTemplate Is Nothing Then
                lTemplate = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo
                lTemplate.Name = EmailTemplateNames.PlantillaDeCorreoConDiseñoRechazo
                lTemplate.EmailSender = "finkok@nasaminetra.com.mx"
                lTemplate.DisplayName = "CFDPro"
                lTemplate.Subject = "Proveedor rechazó la solicitud de cancelación."
                lTemplate.Body = "El cliente no autorizó la Solicitud de Cancelación de CFDIs.<br/>" &
                                 "Si usted no está de acuerdo con la decisión puede simular la Solicitud de Cancelación ante el Servicio de Administración Tributaria."
                lEmailtemplateBAL.Save(lTemplate)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al crear las plantillas obligatorias de correo electrónico. {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Ensures the CANC and CONS series exist for issued invoices, each tied to the first type
    ''' found with direction FacturasEmitidas. A missing series is saved inactive with folios 1 to
    ''' 1,000,000; an existing one, found by the key BookName^Serie, only gets CheckFields. Returns
    ''' True or throws with the original message.
    ''' </summary>
    Public Shared Function VerifySeriesCancelacionEmitidas() As Boolean
        Try
            Dim lTipoComprobanteInfo As New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas}
            Dim mTipoComprobanteDAO As New Satelites.Facturak.DataLayer.CLS_TipoComprobanteDAO
            Dim lTipoComprobanteInfoList As List(Of CLS_TipoComprobanteInfo) = mTipoComprobanteDAO.FindBy(lTipoComprobanteInfo)
            If lTipoComprobanteInfoList IsNot Nothing Then
                If lTipoComprobanteInfoList.Count > 0 Then
                    lTipoComprobanteInfo = lTipoComprobanteInfoList(0)
                    '###
                    Dim lSerieInfo As New CLS_SerieInfo()
                    lSerieInfo.Rfc = String.Empty
                    ' Must equal SeriesDefault.Cancelacion, because ObtenerEstatusDeCancelacion
                    ' looks the series up by that constant and fails if it is absent.
                    lSerieInfo.Serie = "CANC"
                    ' Fixed approval values are stored on the series: number 1234 and the current
                    ' year at the time of creation.
                    lSerieInfo.ApprovalNumber = CLng(1234)
                    lSerieInfo.ApprovalYear = Now.Year
                    lSerieInfo.FirstFolio = 1L
                    lSerieInfo.LastFolio = 1000000L
                    lSerieInfo.SerialKey = "Serial Key"
                    lSerieInfo.Active = False
                    lSerieInfo.OperationType = CType(lTipoComprobanteInfo.Id, TypeCFD)
                    '
                    Dim lFolioInfo As New CLS_FoliosInfo() With {
                        .ApprovalNumber = lSerieInfo.ApprovalNumber,
                        .ApprovalYear = lSerieInfo.ApprovalYear,
                        .FirstFolio = lSerieInfo.FirstFolio,
                        .LastFolio = lSerieInfo.LastFolio,
                        .SerialKey = "Serial Key"
                    }
                    ' The folio range is repeated as a CLS_FoliosInfo entry with the same approval
                    ' values and limits as the series.
                    lSerieInfo.Folios.Add(lFolioInfo)
                    '###
                    Dim lkey As String = String.Format("{0}^{1}", CLS_SerieDAO.BookName, lSerieInfo.Serie)
                    If (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(lkey) <= 0 Then
                        Call New CLS_SerieBAL().Save(lSerieInfo, True)
                    Else
                        Call New CLS_OperacionDAO().CheckFields(lkey)
                    End If
                End If
            End If

            '###
            lTipoComprobanteInfo = New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas}
            ' The type lookup is repeated, so both series are attached to the same first result
            ' unless the data changes between the two calls.
            lTipoComprobanteInfoList = mTipoComprobanteDAO.FindBy(lTipoComprobanteInfo)
            If lTipoComprobanteInfoList IsNot Nothing AndAlso lTipoComprobanteInfoList.Count > 0 Then
                '###
                lTipoComprobanteInfo = lTipoComprobanteInfoList(0)
                '###
                Dim lSerieInfo As New CLS_SerieInfo()
                lSerieInfo.Rfc = String.Empty
                ' Must equal SeriesDefault.ConsultasCancelacion, which ObtenerEstatusDeCancelacion
                ' reads and locks on every query.
                lSerieInfo.Serie = "CONS"
                lSerieInfo.ApprovalNumber = CLng(1234)
                lSerieInfo.ApprovalYear = Now.Year
                lSerieInfo.FirstFolio = 1L
                lSerieInfo.LastFolio = 1000000L
                lSerieInfo.SerialKey = "Serial Key"
                lSerieInfo.Active = False
                lSerieInfo.OperationType = CType(lTipoComprobanteInfo.Id, TypeCFD)
                '
                Dim lFolioInfo As New CLS_FoliosInfo() With {
                        .ApprovalNumber = lSerieInfo.ApprovalNumber,
                        .ApprovalYear = lSerieInfo.ApprovalYear,
                        .FirstFolio = lSerieInfo.FirstFolio,
                        .LastFolio = lSerieInfo.LastFolio,
                        .SerialKey = "Serial Key"
                    }
                lSerieInfo.Folios.Add(lFolioInfo)
                '###
                Dim lkey As String = String.Format("{0}^{1}", CLS_SerieDAO.BookName, lSerieInfo.Serie)
                If (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(lkey) <= 0 Then
                    Call New CLS_SerieBAL().Save(lSerieInfo, True)
                Else
                    Call New CLS_OperacionDAO().CheckFields(lkey)
                End If
            End If

            ' Reached even when no FacturasEmitidas type exists; in that case no series is created
            ' and True is still returned.
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Does the same as VerifySeriesCancelacionEmitidas for received invoices: it creates CANCREC
    ''' and CONSREC, tied to the first type with direction FacturasRecibidas. Those literals must
    ''' match SeriesDefault.RecibidasCancelacion and RecibidasConsultasCancelacion, which the
    ''' accept, reject and supplier polling methods require.
    ''' </summary>
    Public Shared Function VerifySeriesCancelacionRecibidas() As Boolean
        Try
            Dim lTipoComprobanteInfo As New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas}
            Dim mTipoComprobanteDAO As New Satelites.Facturak.DataLayer.CLS_TipoComprobanteDAO
            Dim lTipoComprobanteInfoList As List(Of CLS_TipoComprobanteInfo) = mTipoComprobanteDAO.FindBy(lTipoComprobanteInfo)
            If lTipoComprobanteInfoList IsNot Nothing Then
                If lTipoComprobanteInfoList.Count > 0 Then
                    lTipoComprobanteInfo = lTipoComprobanteInfoList(0)
                    '###
                    Dim lSerieInfo As New CLS_SerieInfo()
                    lSerieInfo.Rfc = String.Empty
                    lSerieInfo.Serie = "CANCREC"
                    lSerieInfo.ApprovalNumber = CLng(1234)
                    lSerieInfo.ApprovalYear = Now.Year
                    lSerieInfo.FirstFolio = 1L
                    lSerieInfo.LastFolio = 1000000L
                    lSerieInfo.SerialKey = "Serial Key"
                    lSerieInfo.Active = False
                    lSerieInfo.OperationType = CType(lTipoComprobanteInfo.Id, TypeCFD)
                    '
                    Dim lFolioInfo As New CLS_FoliosInfo() With {
                        .ApprovalNumber = lSerieInfo.ApprovalNumber,
                        .ApprovalYear = lSerieInfo.ApprovalYear,
                        .FirstFolio = lSerieInfo.FirstFolio,
                        .LastFolio = lSerieInfo.LastFolio,
                        .SerialKey = "Serial Key"
                    }
                    lSerieInfo.Folios.Add(lFolioInfo)
                    '###
                    Dim lkey As String = String.Format("{0}^{1}", CLS_SerieDAO.BookName, lSerieInfo.Serie)
                    If (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(lkey) <= 0 Then
                        Call New CLS_SerieBAL().Save(lSerieInfo, True)
                    Else
                        Call New CLS_OperacionDAO().CheckFields(lkey)
                    End If
                End If
            End If

            '###
            lTipoComprobanteInfo = New CLS_TipoComprobanteInfo With {.CFDDirection = CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas}
            lTipoComprobanteInfoList = mTipoComprobanteDAO.FindBy(lTipoComprobanteInfo)
            If lTipoComprobanteInfoList IsNot Nothing AndAlso lTipoComprobanteInfoList.Count > 0 Then
                '###
                lTipoComprobanteInfo = lTipoComprobanteInfoList(0)
                '###
                Dim lSerieInfo As New CLS_SerieInfo()
                lSerieInfo.Rfc = String.Empty
                lSerieInfo.Serie = "CONSREC"
                lSerieInfo.ApprovalNumber = CLng(1234)
                lSerieInfo.ApprovalYear = Now.Year
                lSerieInfo.FirstFolio = 1L
                lSerieInfo.LastFolio = 1000000L
                lSerieInfo.SerialKey = "Serial Key"
                lSerieInfo.Active = False
                lSerieInfo.OperationType = CType(lTipoComprobanteInfo.Id, TypeCFD)
                '
                Dim lFolioInfo As New CLS_FoliosInfo() With {
                        .ApprovalNumber = lSerieInfo.ApprovalNumber,
                        .ApprovalYear = lSerieInfo.ApprovalYear,
                        .FirstFolio = lSerieInfo.FirstFolio,
                        .LastFolio = lSerieInfo.LastFolio,
                        .SerialKey = "Serial Key"
                    }
                lSerieInfo.Folios.Add(lFolioInfo)
                '###
                Dim lkey As String = String.Format("{0}^{1}", CLS_SerieDAO.BookName, lSerieInfo.Serie)
                If (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetId(lkey) <= 0 Then
                    Call New CLS_SerieBAL().Save(lSerieInfo, True)
                Else
                    Call New CLS_OperacionDAO().CheckFields(lkey)
                End If
            End If

            ' Reached even when no FacturasRecibidas type exists; in that case no series is
            ' created and True is still returned.
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("{0}", ex.Message))
        End Try
    End Function
#End Region

End Class
End Namespace
