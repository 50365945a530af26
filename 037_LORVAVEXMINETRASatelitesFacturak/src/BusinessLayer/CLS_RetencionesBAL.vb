' Manages withholding certificates kept in the Retencion_Captura book, and the application setup
' around them. GetRetencion turns a header row plus its tax and complement rows into a
' RetencionesEntity. CreateCfdWithLorvavexLibrary2 takes that entity and checks company,
' certificate, serie and folio data inside one database transaction. It then seals the record
' through the CFD library and sends it to the provider chosen in the general configuration; when
' SaveComprobante is set, it commits and records the stamp. CancelarRetencion needs the UUID and
' the XML export needs the XML that this step writes back. The remaining methods are get-or-create
' setup (book structure, field template, view, filters, subsets, integrator tabs, buttons,
' reports), several of which look up objects made by the others, and the only shared state is
' TempPath, the DAL holding the connection string, and the global gGeneralConfig that stamping
' loads once and then reuses.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Business layer for withholding certificates over the Retencion_Captura book: stamping,
    ''' loading, cancelling and exporting. It also does the one-time setup of views, filters, tabs,
    ''' buttons and reports. The setup methods are get-or-create: they look up by name or code and
    ''' create only what is missing, so repeated calls add nothing.
    ''' </summary>
    Public Class CLS_RetencionesBAL
        ''' <summary>
        ''' Defaults to the application folder. The restored key file and retencion.xml are written
        ''' here during stamping.
        ''' </summary>
        Private m_TempPath As String = Application.StartupPath
        ''' <summary>
        ''' Name of the capture book used by name lookups throughout this class. It must match the
        ''' book created by GetBookStructure.
        ''' </summary>
        Private m_BookName As String = "Retencion_Captura"
        ''' <summary>
        ''' Written into the template's Version by GetBookStructure and read nowhere else in this
        ''' class, so changing it only affects book structures built after the change.
        ''' </summary>
        Private m_Version As String = "4.2.0.1"


        ''' <summary>
        ''' The subset buttons require a template with this name to exist.
        ''' </summary>
        Public Const m_ViewName As String = "RetencionGeneradaView"

        ''' <summary>
        ''' The single DAL owned by this object. The ConnectionString property stores its value
        ''' here, and CancelarRetencion writes the cancelled status through it. Stamping, export and
        ''' setup methods create their own DAL or BAL objects, and only some of them get a copy of
        ''' ConnectionString, so setting the property does not reach every database call made from
        ''' this class.
        ''' </summary>
        Private m_RetencionesDAL As New DataLayer.CLS_Retencion_DAL

        ''' <summary>
        ''' Read when CreateCfdWithLorvavexLibrary2 builds its output path and hands the folder to
        ''' CertificadoBAL, so it has to point to an existing, writable folder before stamping
        ''' starts. Cancellation and the export methods never read it, and button icons go to a
        ''' CXCTmp folder under the application folder instead.
        ''' </summary>
        Public Property TempPath() As String
            Get
                Return m_TempPath
            End Get
            Set(ByVal Value As String)
                m_TempPath = Value
            End Set
        End Property

        ''' <summary>
        ''' The connection string lives on the DAL. The helper classes created in
        ''' CreateCfdWithLorvavexLibrary2 get it copied from here.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_RetencionesDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                ' Set this before any other call. CreateCfdWithLorvavexLibrary2 and
                ' SaveRetencionEmitidaReport copy the value into the objects they create at the
                ' moment they run, so a value set later does not reach a run already in progress.
                m_RetencionesDAL.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Lookup codes for the default integrator and subset. A changed code makes the next call
        ''' create new ones instead of finding the existing ones.
        ''' </summary>
        Public Const m_DefaultIntegradorCode As String = "eIntegradorRetenciones"
        ''' <summary>
        ''' GetOrCreateDefaultSubset uses this both as the lookup key and as the Code it saves on a
        ''' new subset, so the two stay equal by construction.
        ''' </summary>
        Public Const m_DefaultSubsetCode As String = "eSubconjuntoretenciones"

#Region "General functions "
        ''' <summary>
        ''' Convenience overload with no addenda and invoice control off. Existing-document
        ''' verification is on, and an existing document is returned rather than raising an error.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CFDLib.Entities.Retenciones.RetencionesEntity, ByVal SaveComprobante As Boolean) As CLS_ComprobanteInfo
            ' The True passed for VerifyExistingComprobante has no effect, because the full
            ' overload recomputes that flag from the record's IsCancelled and UUID before reading
            ' it. Invoice control is passed as False, so this overload never writes a control
            ' entry for the folio.
            Return CreateCfdWithLorvavexLibrary2(OperacionInfo, Nothing, SaveComprobante, True, False, True)
        End Function

        Private m_ConnectionString As String
        ''' <summary>
        ''' Builds, seals and stamps a withholding record, then stores the result. Company data,
        ''' certificate, serie/folio and folio-control checks all run before anything is sent to the
        ''' provider. Each missing piece throws a message naming what to configure. Every exception
        ''' leaving this method is rewrapped with the method name.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CFDLib.Entities.Retenciones.RetencionesEntity,
                                ByVal AddendaInfo As CLS_AddendaInfo,
                                ByVal SaveComprobante As Boolean,
                                ByVal VerifyExistingComprobante As Boolean,
                                ByVal UserInvoiceControl As Boolean,
                                ByVal RegresarComprobanteExistente As Boolean) As CLS_ComprobanteInfo

            Dim m_ComprobanteInfo As CLS_ComprobanteInfo = Nothing
            ' Declared before the outer Try so both Catch handlers can test it. It stays Nothing
            ' for failures that happen before the transaction is opened, such as missing company
            ' data or no active certificate, and in that case neither handler attempts a rollback.
            Dim m_SqlCommand As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction = Nothing
            Try
                Dim m_ComprobanteBAL As New CLS_ComprobanteBAL
                m_ComprobanteBAL.ConnectionString = ConnectionString


                Dim m_Comprobante As CLS_ComprobanteInfo = Nothing


                ' Verification applies when the record is cancelled or already carries a UUID. A
                ' live record with no UUID yet is treated as new and goes straight on to stamping.
                VerifyExistingComprobante = IIf(OperacionInfo.Retenciones.IsCancelled = False AndAlso String.IsNullOrEmpty(OperacionInfo.Retenciones.UUID), False, True)

                ' A record that already has a UUID (or is cancelled) and is flagged generated
                ' returns Nothing before any certificate, folio or provider work happens. Nothing
                ' from this method can mean "already stamped" as well as "the provider returned
                ' nothing".
                If VerifyExistingComprobante AndAlso OperacionInfo.Retenciones.IsGenerated Then
                    Return Nothing
                End If
                If VerifyExistingComprobante AndAlso Not m_Comprobante Is Nothing Then


                    If Not m_Comprobante.IsCancelled Then
                        m_Comprobante.NumeroControl = String.Format("***{0}***", m_Comprobante.NumeroControl)
                        If Not RegresarComprobanteExistente Then
                            Throw New Exception(String.Format("Documento [{0}{1}] ya ha sido generado y esta activo.", m_Comprobante.FolioSeries, m_Comprobante.FolioNumber))
                        End If

                        If VerifyExistingComprobante AndAlso Not m_Comprobante Is Nothing Then
                            Return m_Comprobante
                        End If


                    End If
                End If

                Dim m_ConfigClient As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                ' The client configuration is read on every call. Its proxy settings go into
                ' pConfigHandler, and the same object is handed to the certificate-expiry and
                ' folio-count notifications, so all three work from one snapshot for this run.
                Dim config As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = m_ConfigClient.GetConfig()


                ' The general configuration is a shared global, loaded on first use and not
                ' reloaded here. Configuration changes made after that are not seen by this method
                ' while gGeneralConfig stays set.
                If gGeneralConfig Is Nothing Then
                    Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
                    GeneralConfigBAL.ConnectionString = ConnectionString
                    gGeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion
                End If


                Dim CompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                CompaniaBAL.ConnectionString = ConnectionString
                Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                ' Company data is read once here and used only later, in the ComplementRetencion
                ' call that fills the issuer. A missing company row stops the run before any
                ' transaction exists, so there is nothing to roll back at that point.
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo()

                If CompaniaInfo Is Nothing Then
                    Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                End If

                Dim CertificadoBAL As New CLS_CertificadoBAL
                CertificadoBAL.ConnectionString = ConnectionString
                CertificadoBAL.TempPath = TempPath
                Dim CertificadoInfo As CLS_CertificadoInfo
                ' The certificate is chosen by the record's FechaExp, not by the clock at stamping
                ' time. A record with no active certificate for that date stops here.
                CertificadoInfo = CertificadoBAL.GetCertificadoActivo(OperacionInfo.Retenciones.FechaExp)
                If CertificadoInfo Is Nothing Then
                    Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                End If
                ' The key file is written out from the database, and its path becomes FileKeyPath
                ' for sealing. TempPath must exist and be writable before this runs.
                CertificadoInfo.ResultKeyFile = CertificadoBAL.RestoreCertificadoFileFromDb(CertificadoInfo)
                ' Runs on every attempt that gets this far and before the transaction is opened.
                ' An expiry notice can therefore be raised even when the same run later fails on
                ' the serie, the folios or the provider credentials.
                CertificadoBAL.NotifyCertificateExpiration(CertificadoInfo, config)

                ' One transaction covers the serie/folio read and the invoice-control insert. It
                ' is committed only after the provider has returned a stamped record and
                ' SaveComprobante is set, so a failed stamp rolls back the control entry written
                ' by this call.
                m_SqlCommand = New PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)


                Dim SerieBAL As New CLS_SerieBAL
                SerieBAL.ConnectionString = ConnectionString
                ' The lookup goes through m_SqlCommand, the same command that later carries the
                ' invoice-control insert, so both take part in the one transaction. Serie name and
                ' explicit folio come from the record as loaded; when no serie comes back, the run
                ' stops just below.
                Dim SerieFolioInfo As CLS_SerieInfo = SerieBAL.GetSerieFolio(OperacionInfo.Retenciones.Serie, OperacionInfo.Retenciones.FolioInt, m_SqlCommand, False)

                If SerieFolioInfo Is Nothing Then
                    ' This throw is outside the inner Try, so the outer Catch handles it: it rolls
                    ' back the transaction opened above and wraps the message with the method
                    ' name.
                    Throw New Exception(String.Format("La serie especificada en Operacion.FolioSerie no se encontró {0}.", OperacionInfo.Retenciones.Serie))
                End If

                Dim m_FoliosControlBAL As New CLS_FoliosControlBAL
                m_FoliosControlBAL.ConnectionString = ConnectionString
                ' Created empty so the variable is never Nothing. Outside SAT2013 it stays empty
                ' and is not read again, because the notification after the commit takes the serie
                ' path for those versions.
                Dim m_FoliosControlInfo As New CLS_FoliosControlInfo

                ' Under SAT2013, availability depends on purchased versus consumed folios. The
                ' per-serie range check further down applies only to the other versions.
                If gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.SAT2013 Then
                    m_FoliosControlInfo = m_FoliosControlBAL.GetFoliosControl(m_SqlCommand)
                    ' The check uses figures read before this stamp is made. With 100 purchased
                    ' and 100 consumed the run continues, because 100 > 100 is false. It throws
                    ' only once consumed exceeds purchased, for example 101 against 100. A missing
                    ' control row throws as well.
                    If m_FoliosControlInfo Is Nothing OrElse m_FoliosControlInfo.FolioConsumidos > m_FoliosControlInfo.FoliosComprados Then
                        Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.Retenciones.Serie))
                    End If

                End If


                ' An explicit folio on the record wins; otherwise the serie's next folio is used.
                ' For example, FolioInt 0 with NextFolio 57 gives folio 57, while FolioInt 12
                ' gives 12 whatever NextFolio is. GetRetencion stores 0 when the Folio column is
                ' null.
                Dim Folio As Integer
                If OperacionInfo.Retenciones.FolioInt > 0 Then
                    Folio = CInt(OperacionInfo.Retenciones.FolioInt)
                Else
                    Folio = CInt(SerieFolioInfo.NextFolio)
                End If

                ' Created on every run, but it writes only when the caller asked for invoice
                ' control. The convenience overload passes False, so runs through that overload
                ' never reach the insert.
                Dim m_InvoiceControlBAL As Interfaces.CLS_InvoiceControlBAL = New Interfaces.CLS_InvoiceControlBAL
                m_InvoiceControlBAL.ConnectionString = ConnectionString
                ' The control entry is written inside the transaction, so a failed stamp rolls it
                ' back with the rest. Cancelled records never get an entry.
                If UserInvoiceControl And Not OperacionInfo.Retenciones.IsCancelled Then
                    ' The entry uses the Serie and Rfc of the serie record that was found,
                    ' together with the folio chosen above. It therefore matches the values put
                    ' into foliosHandler a few steps later.
                    m_InvoiceControlBAL.Insert(SerieFolioInfo.Serie, Folio, SerieFolioInfo.Rfc, m_SqlCommand)
                End If

                ' Holds every library setting for this run: decimal places and exchange-rate
                ' visibility from the general configuration, sealing switched on, the integrator
                ' id, the Konesh values, proxy data and, for some providers, the PAC user and
                ' password. The same object goes to GeneraFacturaEx and to whichever Certify
                ' method runs, so anything added here reaches both.
                Dim pConfigHandler As New CFDLib.Entities.ConfiguracionEntity
                pConfigHandler.CantidadDecimalesEnCFD = gGeneralConfig.NoDecimalesCFD

                pConfigHandler.HideExchangeRate = gGeneralConfig.HideExchangeRateXML
                ' Sealing is always requested. The private key reaches the library only through
                ' the key file restored from the database, which is passed below as FileKeyPath.
                pConfigHandler.SellarComprobante = True


                pConfigHandler.IdIntegrator = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador), PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador))

                ' In production, the four Konesh values are read from the general configuration
                ' through Decodifica_; in test mode, fixed test values are used instead. The proxy
                ' fields are copied from the client configuration unchanged, whatever the mode.
                With pConfigHandler
                    .Konesh_token = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_token), "TKN_LORVAVEX_TEST")
                    .Konesh_cuenta = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), "CTA_LORVAVEX_TEST")
                    .Konesh_usuario = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), "USR_LORVAVEX_TEST")
                    .Konesh_password = IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_password), "PSW_LORVAVEX_TEST")
                    .IsProxy = config.IsProxy
                    .ProxyServer = config.ProxyServer
                    .ProxyPort = config.ProxyPort
                    .ProxyUser = config.ProxyLogin
                    .ProxyPassword = config.ProxyPass

                End With


                ' PAC credentials are loaded for SolucionFactible only in production, and for
                ' FacturaOne and FactureHoy in both modes. Missing credentials in those cases stop
                ' the process before anything is sealed.
                If (gGeneralConfig.CFDIEnProduccion AndAlso gGeneralConfig.PSECFDI = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible) Or gGeneralConfig.PSECFDI = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FacturaOne Or gGeneralConfig.PSECFDI = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FactureHoy Then
                    Dim m_ConfigPACBAL As New CLS_ConfiguracionPacBAL
                    ' Loaded only for the providers named in the condition above. For every other
                    ' provider, pConfigHandler's UsuarioPAC and PasswordPAC are not assigned in
                    ' this method.
                    Dim m_ConfigPACInfo As CLS_ConfiguracionPacInfo = m_ConfigPACBAL.GetConfiguracionPAC
                    If Not m_ConfigPACInfo Is Nothing Then
                        pConfigHandler.UsuarioPAC = m_ConfigPACInfo.Usuario
                        pConfigHandler.PasswordPAC = m_ConfigPACInfo.Password
                    Else
                        Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                    End If

                End If

                ' Copies certificate fields into the library's own entity type. The private key is
                ' not among them; it reaches the library through the restored key file path passed
                ' to GeneraFacturaEx.
                Dim certificadoInfoHandler As New CFDLib.Entities.CertificadoEntity
                With certificadoInfoHandler
                    .Active = CertificadoInfo.Active
                    .Data = CertificadoInfo.Data
                    .SerialNumber = CertificadoInfo.SerialNumber
                    .ValidFrom = CertificadoInfo.ValidFrom
                    .ValidTo = CertificadoInfo.ValidTo
                    .PrivateKeyLength = CertificadoInfo.PrivateKeyLength

                End With


                ' Approval data, RFC and the serie range come from the serie record. NextFolio,
                ' however, carries the folio chosen above, so an explicit FolioInt on the record
                ' is what the library receives and what the range test below checks.
                Dim foliosHandler As New CFDLib.Entities.FoliosEntity
                With foliosHandler
                    .ApprovalNumber = SerieFolioInfo.ApprovalNumber
                    .ApprovalYear = SerieFolioInfo.ApprovalYear
                    .FirstFolio = SerieFolioInfo.FirstFolio
                    .LastFolio = SerieFolioInfo.LastFolio
                    .NextFolio = Folio
                    .Rfc = SerieFolioInfo.Rfc
                    .SerialKey = SerieFolioInfo.SerialKey
                    .Serie = SerieFolioInfo.Serie

                    ' Outside SAT2013 the folio must lie inside the serie's range. With LastFolio
                    ' 100, folio 100 passes and folio 101 throws.
                    If Not gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.SAT2013 AndAlso .NextFolio > .LastFolio Then
                        Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieFolioInfo.Serie))
                    End If

                End With



                ' Called only after every configuration, certificate and folio check has passed.
                ' From here on, OperacionInfo refers to the wrapper returned by
                ' ComplementRetencion, and that wrapper is what GeneraFacturaEx and the provider
                ' receive.
                OperacionInfo = ComplementRetencion(OperacionInfo, CompaniaInfo)


                ' The inner Try covers only sealing, the provider call and the write-back, so its
                ' handler runs for library and provider errors. Failures in the checks above skip
                ' it and go straight to the outer handler.
                Try

                    ' FileKeyPath is the key file restored from the database. The local named
                    ' ResultKeyFile just below is a different path: the XML output file that
                    ' GeneraFacturaEx receives.
                    Dim FileKeyPath As String = CertificadoInfo.ResultKeyFile

                    ' The file name is fixed under TempPath, so every call writes the same
                    ' retencion.xml. Two stamping runs sharing a TempPath share that file.
                    Dim ResultKeyFile As String = String.Format("{0}\retencion.xml", TempPath)


                    ' Nothing until GeneraFacturaEx returns the sealed document. The Certify call
                    ' selected below then replaces it with the provider's result, which carries
                    ' the TimbreFiscalDigital data read during the write-back.
                    Dim cfdInfoHandler As CFDLib.Entities.CfdEntity = Nothing


                    ' The same RetencionHandler type performs the provider cancellation calls in
                    ' CancelarRetencion.
                    Dim Renta As New CFDLib.Bussines.RetencionHandler

                    ' Receives the certificate and folio entities, the completed record, the
                    ' restored key path, the retencion.xml path and pConfigHandler. Its result is
                    ' the input that each Certify call below takes and replaces.
                    cfdInfoHandler = Renta.GeneraFacturaEx(certificadoInfoHandler, foliosHandler, OperacionInfo, FileKeyPath, ResultKeyFile, pConfigHandler)

                    ' IIf evaluates both arguments, so both library objects are created and one is
                    ' discarded. The variable is inferred as Object, so the Certify calls below
                    ' are bound at run time. A wrong method name or argument list only fails when
                    ' that provider's branch runs.
                    Dim m_Certification = IIf(gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.SAT2013, New CFDLib.CFD33, New CFDLib.CFD3)


                    ' The provider comes from gGeneralConfig.PSECFDI. Every populated case passes
                    ' the same eight arguments in the same order (record, sealed result,
                    ' configuration, user, password, send flag, license code, project code) and
                    ' differs only in the method it calls.
                    Select Case gGeneralConfig.PSECFDI

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.Edicom
                            ' The flag passed third from last is true only when running in
                            ' production with SendCFDIToMinetra set. The same expression is
                            ' passed to every provider below.
                            cfdInfoHandler = m_Certification.CertifyRetencionWithEdicom(OperacionInfo, cfdInfoHandler, pConfigHandler, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.ConectaCFDI

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FinkOK

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                            ' UserName and Password here are the general-configuration pair. They
                            ' are separate from the PAC credentials, which reach the library
                            ' inside pConfigHandler.
                            cfdInfoHandler = m_Certification.CertifyRetencionWithSolucionFactible(OperacionInfo, cfdInfoHandler, pConfigHandler, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)   'obtener el usuario y contraseña

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                            cfdInfoHandler = m_Certification.CertifyRetencionWithComercioDigital(OperacionInfo, cfdInfoHandler, pConfigHandler, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FacturaOne

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.FactureHoy
                            cfdInfoHandler = m_Certification.CertifyRetencionWithFactureHoy(OperacionInfo, cfdInfoHandler, pConfigHandler, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)

                        Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                            cfdInfoHandler = m_Certification.CertifyRetencionWithInvoiceOne(OperacionInfo, cfdInfoHandler, pConfigHandler, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion And gGeneralConfig.SendCFDIToMinetra, PROCNASA.GLOBAL.CONFIG.LicenseCode, PROCNASA.GLOBAL.CONFIG.ProjectCode)

                    End Select

                    ' Only a non-Nothing result is written back. When the provider returns
                    ' Nothing, the method returns Nothing without committing.
                    If Not cfdInfoHandler Is Nothing Then
                        OperacionInfo.Retenciones.XML = cfdInfoHandler.CFDXML
                        OperacionInfo.Retenciones.IsCancelled = False
                        OperacionInfo.Retenciones.FechaTimbrado = cfdInfoHandler.TimbreFiscalDigital.FechaTimbrado
                        OperacionInfo.Retenciones.UUID = cfdInfoHandler.TimbreFiscalDigital.UUID
                        ' IsCancelled False, IsGenerated True and a non-empty UUID together are
                        ' what the start of this method treats as already stamped. A second call
                        ' on the same entity therefore returns Nothing before any folio or
                        ' provider work.
                        OperacionInfo.Retenciones.IsGenerated = True

                        ' Serie and folio are taken from the stamped result rather than from the
                        ' request, so the stored values match the XML.
                        OperacionInfo.Retenciones.Serie = cfdInfoHandler.Serie
                        OperacionInfo.Retenciones.FolioInt = cfdInfoHandler.Folio
                        ' Cert and NumCert describe the certificate chosen for FechaExp in this
                        ' run, while CertificadoSAT and SelloSAT come from the stamp.
                        OperacionInfo.Retenciones.Cert = certificadoInfoHandler.Data
                        OperacionInfo.Retenciones.NumCert = certificadoInfoHandler.SerialNumber
                        OperacionInfo.Retenciones.CertificadoSAT = cfdInfoHandler.TimbreFiscalDigital.noCertificadoSAT
                        OperacionInfo.Retenciones.SelloSAT = cfdInfoHandler.TimbreFiscalDigital.selloSAT
                        ' With SaveComprobante False, the stamp data is only set on the shared
                        ' entity. The transaction is rolled back, and no status or QR code is written
                        ' to the book.
                        If SaveComprobante Then


                            ' The commit comes before the status update and the QR code below.
                            ' Those two are not given m_SqlCommand, so they run outside the
                            ' committed transaction, and a failure in either cannot undo what was
                            ' just committed.
                            m_SqlCommand.CommitTransaction()
                            m_SqlCommand.Dispose()

                            With New DataLayer.CLS_Retencion_DAL
                                .ConnectionString = ConnectionString
                                ' UpdateStatusGenerado receives the Retenciones object that
                                ' already holds the values written back above. It runs on a fresh
                                ' DAL that uses this instance's connection string.
                                .UpdateStatusGenerado(OperacionInfo.Retenciones)

                            End With

                            With New CLS_QRCodeBAL
                                .ConnectionString = ConnectionString
                                ' BuildAndInsertQRCode receives the whole entity, including the
                                ' issuer RFC that ComplementRetencion copied from company data and
                                ' the UUID from the stamp.
                                .BuildAndInsertQRCode(OperacionInfo)


                            End With


                            ' The notification is given the folio-control figures read before this
                            ' stamp was made.
                            If gGeneralConfig.CFDVersion = CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.SAT2013 Then
                                m_FoliosControlBAL.NotifyCantidadFolios(m_FoliosControlInfo, config)
                            Else
                                ' Outside SAT2013, the serie path receives the folio just used and
                                ' the serie data read at the start. With NextFolio 57 and an
                                ' explicit folio 12, the notification concerns folio 12.
                                SerieBAL.NotifyCantidadFolios(Folio, SerieFolioInfo, config)
                            End If
                        Else
                            m_SqlCommand.RollBackTransaction()
                            m_SqlCommand.Dispose()
                        End If


                        m_ComprobanteInfo = New CLS_ComprobanteInfo
                        ' The returned CLS_ComprobanteInfo is new and empty. The stamp results are
                        ' on OperacionInfo.Retenciones, which the caller shares.
                        Return m_ComprobanteInfo
                    End If
                Catch ex As Exception

                    ' Rollback runs only when a transaction is still open. An error during
                    ' rollback is swallowed, so the exception rethrown is the one that caused the
                    ' failure.
                    If Not m_SqlCommand Is Nothing Then
                        If Not m_SqlCommand.Transaction Is Nothing Then
                            Try
                                m_SqlCommand.RollBackTransaction()
                                m_SqlCommand.Dispose()
                            Catch ex1 As Exception
                            End Try
                        End If
                        ' Clearing the variable keeps the outer handler from trying a second
                        ' rollback on the same command once the inner handler has dealt with it.
                        m_SqlCommand = Nothing
                    End If
                    Throw ex

                Finally
                End Try

            Catch ex As Exception
                ' This handler is reached directly for failures before the inner Try, such as a
                ' missing serie, no available folios or missing PAC credentials, while the
                ' transaction opened above is still pending.
                If Not m_SqlCommand Is Nothing AndAlso Not m_SqlCommand.Transaction Is Nothing Then
                    Try
                        m_SqlCommand.RollBackTransaction()
                        m_SqlCommand.Dispose()
                    Catch ex1 As Exception
                    End Try
                End If

                ' The outer handler also receives exceptions rethrown by the inner one, so callers
                ' always see a single wrapped message. The original exception is not kept as
                ' InnerException; only its message and stack trace survive as text.
                Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
            End Try

        End Function
#End Region

#Region "Metodos para el manejo de la Vista RetencionGeneradaView"

        ''' <summary>
        ''' Loads one withholding record by Num_doc together with its tax rows and all complements.
        ''' When the header row is missing, only Retenciones is filled, with the defaults set above.
        ''' Emisor, Receptor, Periodo, Totales and Complementos then stay Nothing, so callers must
        ''' check before using them.
        ''' </summary>
        Public Function GetRetencion(ByVal folio As Integer) As CFDLib.Entities.Retenciones.RetencionesEntity
            Dim m_DataSetInfo As CLS_BookDataset

            Dim retencion As New CFDLib.Entities.Retenciones.RetencionesEntity

            retencion.Retenciones = New CFDLib.Entities.Retenciones.BaseRetencionEntity
            ' FechaExp is always the moment of loading, because the book's FechaExp column is not
            ' read here. Certificate selection in CreateCfdWithLorvavexLibrary2 and in
            ' CancelarRetencion uses this value.
            retencion.Retenciones.FechaExp = Date.Now
            ' Version is fixed at 1.0 for every loaded record; no column is read for it.
            retencion.Retenciones.Version = "1.0"

            ' The folio is an Integer formatted straight into the condition; folio 15 gives the
            ' filter Num_doc = 15.
            m_DataSetInfo = New CLS_BookDataset(m_BookName, String.Format("Num_doc = {0}", folio))
            ' HeaderTable may be Nothing. In that case only the defaults set above are returned,
            ' just as when the table has no rows.
            If Not m_DataSetInfo.HeaderTable Is Nothing Then
                If m_DataSetInfo.HeaderTable.Rows.Count > 0 Then

                    ' Id comes from the argument, not from a column, so it always equals the
                    ' Num_doc used in the filter.
                    retencion.Retenciones.Id = folio

                    Dim BookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                    Dim bookinfo As CLS_BookInfo = BookBAL.GetBook(m_BookName)

                    ' BookId comes from a name lookup made on every load that finds a row, not
                    ' from the dataset itself.
                    retencion.Retenciones.BookId = bookinfo.Id

                    ' Each column is read with a DBNull check. A null becomes the empty string, 0
                    ' or the sentinel given as the last argument. The Object value is converted to
                    ' the property type when assigned.
                    retencion.Retenciones.CveRetenc = If(m_DataSetInfo.HeaderTable.Rows(0)("CveRet") Is DBNull.Value = False, m_DataSetInfo.HeaderTable.Rows(0)("CveRet"), String.Empty)
                    retencion.Retenciones.DescRetenc = If(m_DataSetInfo.HeaderTable.Rows(0)("Descr") Is DBNull.Value = False, m_DataSetInfo.HeaderTable.Rows(0)("Descr"), String.Empty)

                    retencion.Retenciones.Serie = If(m_DataSetInfo.HeaderTable.Rows(0)("serie") Is DBNull.Value = False, m_DataSetInfo.HeaderTable.Rows(0)("serie"), String.Empty)
                    ' A null Folio becomes 0, which makes CreateCfdWithLorvavexLibrary2 fall back
                    ' to the serie's next folio.
                    retencion.Retenciones.FolioInt = If(m_DataSetInfo.HeaderTable.Rows(0)("Folio") Is DBNull.Value = False, m_DataSetInfo.HeaderTable.Rows(0)("Folio"), 0)

                    ' With 0 as the fallback, a null flag column reads as False.
                    retencion.Retenciones.IsCancelled = IIf(m_DataSetInfo.HeaderTable.Rows(0)("isCancelled") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("isCancelled"), 0)
                    retencion.Retenciones.IsGenerated = IIf(m_DataSetInfo.HeaderTable.Rows(0)("isGenerated") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("isGenerated"), 0)
                    ' The three values read here, isCancelled, isGenerated and uuid, are exactly
                    ' what CreateCfdWithLorvavexLibrary2 tests first. A row with isGenerated 1 and
                    ' a uuid makes that method return Nothing without stamping, while an empty
                    ' uuid and a false isCancelled make it treat the row as new.
                    retencion.Retenciones.UUID = IIf(m_DataSetInfo.HeaderTable.Rows(0)("uuid") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("uuid"), String.Empty)

                    retencion.Retenciones.Cert = IIf(m_DataSetInfo.HeaderTable.Rows(0)("Cert") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Cert"), String.Empty)
                    retencion.Retenciones.NumCert = IIf(m_DataSetInfo.HeaderTable.Rows(0)("NumCert") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("NumCert"), String.Empty)
                    retencion.Retenciones.Sello = IIf(m_DataSetInfo.HeaderTable.Rows(0)("Sello") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Sello"), String.Empty)


                    ' GetComprobanteXML and ExportToXML both rely on this value. A record never
                    ' stamped, or one whose xml column is null, carries an empty string here.
                    retencion.Retenciones.XML = IIf(m_DataSetInfo.HeaderTable.Rows(0)("xml") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("xml"), String.Empty)
                    retencion.Retenciones.CertificadoSAT = IIf(m_DataSetInfo.HeaderTable.Rows(0)("CertSAT") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("CertSAT"), String.Empty)
                    retencion.Retenciones.SelloSAT = IIf(m_DataSetInfo.HeaderTable.Rows(0)("SelloSAT") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("SelloSAT"), String.Empty)


                    retencion.Retenciones.CveDescripción = IIf(m_DataSetInfo.HeaderTable.Rows(0)("CveDescript") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("CveDescript"), String.Empty)

                    retencion.Emisor = New CFDLib.Entities.Retenciones.EmisorEntity()
                    With retencion.Emisor
                        .CURPE = If(m_DataSetInfo.HeaderTable.Rows(0)("CURPE") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("CURPE"), String.Empty)
                    End With

                    retencion.Receptor = New CFDLib.Entities.Retenciones.ReceptorEntity()
                    With retencion.Receptor
                        ' The String.Empty fallback matters: the Nacional test below calls ToUpper
                        ' on this value, and that call needs a string rather than a null column.
                        .Nacionalidad = If(m_DataSetInfo.HeaderTable.Rows(0)("NacionalidadRec") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("NacionalidadRec"), String.Empty)
                        .eMail = If(m_DataSetInfo.HeaderTable.Rows(0)("email") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("email"), String.Empty)
                        ' Nacional is built only when NacionalidadRec, trimmed and upper-cased,
                        ' equals NACIONAL. " nacional " qualifies; "Nacionalidad" and an empty
                        ' value do not. Extranjero is built exactly when Nacional is Nothing, so
                        ' one of the two is always set.
                        .Nacional = If(Not String.Equals(.Nacionalidad.ToUpper().Trim(), "NACIONAL"), Nothing, New CFDLib.Entities.Retenciones.RNacionalEntity() With {
                                                                                                                        .CURPR = If(m_DataSetInfo.HeaderTable.Rows(0)("CurpReceptor") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("CurpReceptor"), String.Empty),
                                                                                                                        .NomDenRazSocR = If(m_DataSetInfo.HeaderTable.Rows(0)("RaznSocialRecep") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("RaznSocialRecep"), String.Empty),
                                                                                                                        .RFCRecep = If(m_DataSetInfo.HeaderTable.Rows(0)("RFCReceptor") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("RFCReceptor"), String.Empty)})
                        .Extranjero = If(.Nacional Is Nothing, New CFDLib.Entities.Retenciones.RExtranjeroEntity() With {
                                                                                                                          .NomDenRazSocR = If(m_DataSetInfo.HeaderTable.Rows(0)("RaznSocialRecep") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("RaznSocialRecep"), String.Empty),
                                                                                                                          .NumRegIdTrib = If(m_DataSetInfo.HeaderTable.Rows(0)("Registrodeident") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Registrodeident"), String.Empty)
                                                                                                                          }, Nothing)
                    End With

                    ' Null period columns fall back to year 2004 and months 1 to 1. 2004 is the
                    ' lowest year the Ejercicio rule >2003^ in GetTemplateFieldCollection accepts,
                    ' and month 1 passes both month rules.
                    retencion.Periodo = New CFDLib.Entities.Retenciones.PeriodoEntity()
                    With retencion.Periodo
                        .Ejerc = If(m_DataSetInfo.HeaderTable.Rows(0)("Ejercicio") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Ejercicio"), 2004)
                        .MesIni = If(m_DataSetInfo.HeaderTable.Rows(0)("Mesinicial") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Mesinicial"), 1)
                        .MesFin = If(m_DataSetInfo.HeaderTable.Rows(0)("MesFinal") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("MesFinal"), 1)
                    End With

                    ' Header totals fall back to 0, unlike the complement amounts below, which use
                    ' Decimal.MinValue. A null total therefore cannot be told apart from a real
                    ' zero once loaded.
                    retencion.Totales = New CFDLib.Entities.Retenciones.TotalesEntity()
                    With retencion.Totales
                        .MontoTotExent = If(m_DataSetInfo.HeaderTable.Rows(0)("Montoexento") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Montoexento"), 0)
                        .MontoTotGrav = If(m_DataSetInfo.HeaderTable.Rows(0)("Montogravado") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Montogravado"), 0)
                        .MontoTotOperacion = If(m_DataSetInfo.HeaderTable.Rows(0)("Montototal") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Montototal"), 0)
                        .MontTotRet = If(m_DataSetInfo.HeaderTable.Rows(0)("Montototalreten") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(0)("Montototalreten"), 0)
                    End With

                    m_DataSetInfo = Nothing

                    'GET ImpuestosRetenidos

                    m_DataSetInfo = New CLS_BookDataset(CLS_Retencion_ImpRetenidosBAL.BookName, String.Format("{0} = {1}", "idRet", folio))
                    ' ImpuestosRetenidos stays Nothing, not an empty list, when there are no tax
                    ' rows.
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        retencion.Totales.ImpuestosRetenidos = New List(Of CFDLib.Entities.Retenciones.ImpRetenidos)
                        ' Every tax row for the folio is kept, whatever its values. This differs
                        ' from the complement books below, which drop rows that lack a key value.
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1
                            Dim impuestos As New CFDLib.Entities.Retenciones.ImpRetenidos()

                            With impuestos
                                ' Decimal.MinValue marks an amount that was null in the book, and
                                ' the complement filters below test for it. A stored amount equal
                                ' to Decimal.MinValue would be read as missing.
                                .BaseRet = If(m_DataSetInfo.HeaderTable.Rows(i)("BaseImp") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("BaseImp"), Decimal.MinValue)
                                .Impuesto = If(m_DataSetInfo.HeaderTable.Rows(i)("Impuesto") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Impuesto"), String.Empty)
                                ' MontoRet falls back to 0, not Decimal.MinValue, so a missing
                                ' retained amount reads as zero even though BaseRet marks its own
                                ' gap with the sentinel.
                                .MontoRet = If(m_DataSetInfo.HeaderTable.Rows(i)("montoRet") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("montoRet"), 0)
                                .TipoPagoRet = If(m_DataSetInfo.HeaderTable.Rows(i)("TipoPagoRet") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("TipoPagoRet"), String.Empty)

                            End With
                            retencion.Totales.ImpuestosRetenidos.Add(impuestos)
                        Next
                    End If

                    m_DataSetInfo = Nothing

                    'GET enajenacionacciones

                    m_DataSetInfo = New CLS_BookDataset(CLS_EnajenaciondeAccionesBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        ' Enajenación is the first complement read, so it creates the list
                        ' unconditionally. Every later section creates the list only when it is
                        ' still Nothing. Moving another section ahead of this one would discard
                        ' whatever that section had added.
                        retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        ' Each row of the book becomes its own entity, so one folio can carry
                        ' several complements of the same kind. The same holds for every
                        ' complement section below.
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1
                            Dim complEnajDeaccionesEntity As New CFDLib.Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity()

                            With complEnajDeaccionesEntity
                                .ContratoIntermediacion = If(m_DataSetInfo.HeaderTable.Rows(i)("ContratoInterme") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("ContratoInterme"), String.Empty)
                                .Ganancia = If(m_DataSetInfo.HeaderTable.Rows(i)("Ganancia") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Ganancia"), Decimal.MinValue)
                                .Perdida = If(m_DataSetInfo.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue)
                                ' Every complement reads its own Version column and falls back to
                                ' 1.0 when it is null, the same text as the header's fixed
                                ' Version.
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")

                            End With
                            'Agregar las entradas de complenetos 
                            If Not String.IsNullOrEmpty(complEnajDeaccionesEntity.ContratoIntermediacion) Then
                                ' Enajenación rows without ContratoIntermediacion are read but not
                                ' added.
                                retencion.Complementos.Add(complEnajDeaccionesEntity)
                            End If
                        Next
                    End If
                    'Todos los complementos 
                    'obtener los dividendos
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_DividendosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim dividendosComp As New CFDLib.Entities.Retenciones.Complemento.DividendosEntity()

                            With dividendosComp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                ' DividOUtil is built only when TipoSocDistrDiv has a value;
                                ' otherwise it stays Nothing.
                                .DividOUtil = If(m_DataSetInfo.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.DividOUtilEntity() With _
                                 {
                                        .CveTipDivOUtil = m_DataSetInfo.HeaderTable.Rows(i)("MontISRAcredRet"),
                                        .MontDivAcumExt = If(m_DataSetInfo.HeaderTable.Rows(i)("MontDivAcumExt") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontDivAcumExt"), Decimal.MinValue),
                                        .MontDivAcumNal = If(m_DataSetInfo.HeaderTable.Rows(i)("MontDivAcumNal") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontDivAcumNal"), Decimal.MinValue),
                                        .MontISRAcredNal = If(m_DataSetInfo.HeaderTable.Rows(i)("MontISRAcredNal") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontISRAcredNal"), Decimal.MinValue),
                                        .MontISRAcredRetExtranjero = If(m_DataSetInfo.HeaderTable.Rows(i)("ImporteExtranje") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("ImporteExtranje"), Decimal.MinValue),
                                        .MontISRAcredRetMexico = If(m_DataSetInfo.HeaderTable.Rows(i)("MontISRAcrRetEx") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontISRAcrRetEx"), Decimal.MinValue),
                                        .MontRetExtDivExt = If(m_DataSetInfo.HeaderTable.Rows(i)("MontRetExtDivEx") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontRetExtDivEx"), Decimal.MinValue),
                                        .TipoSocDistrDiv = If(m_DataSetInfo.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("TipoSocDistrDiv"), String.Empty)
                                    }, Nothing)
                                ' Remanente is built when ProporcionRem has a value or when
                                ' DividOUtil is missing. A row without DividOUtil therefore always
                                ' carries a Remanente, whose ProporcionRem may still be
                                ' Decimal.MinValue.
                                .Remanente = If(m_DataSetInfo.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value OrElse .DividOUtil Is Nothing, New CFDLib.Entities.Retenciones.Complemento.RemanenteEntity() With _
                                 {
                                        .ProporcionRem = If(m_DataSetInfo.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("ProporcionRem"), Decimal.MinValue)
                                 }, Nothing)
                            End With
                            'Agregar las entradas de complenetos 
                            If dividendosComp.DividOUtil IsNot Nothing OrElse dividendosComp.Remanente.ProporcionRem <> Decimal.MinValue Then
                                ' The OrElse order matters. Remanente is read only when DividOUtil
                                ' is Nothing, and the rule above guarantees that Remanente exists
                                ' in that case. A row with neither TipoSocDistrDiv nor
                                ' ProporcionRem ends up with the sentinel and is dropped.
                                retencion.Complementos.Add(dividendosComp)
                            End If
                        Next
                    End If
                    'obtener los intereses
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_InteresesBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.InteresesEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                ' MontIntNominal keeps Decimal.MinValue when the column is null,
                                ' and the add test below checks for that sentinel. A stored
                                ' nominal interest of zero still counts as present, since 0
                                ' differs from Decimal.MinValue.
                                .MontIntNominal = If(m_DataSetInfo.HeaderTable.Rows(i)("InteresNominal") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("InteresNominal"), Decimal.MinValue)
                                .MontIntReal = If(m_DataSetInfo.HeaderTable.Rows(i)("Interesreal") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Interesreal"), Decimal.MinValue)
                                ' Yes/no columns become the text "SI" or "NO", and a null column
                                ' counts as "NO". If converts the Object value to Boolean at run
                                ' time.
                                .OperFinancDerivad = If(m_DataSetInfo.HeaderTable.Rows(i)("Operacinderivad") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("Operacinderivad"), "SI", "NO"), "NO")
                                .Perdida = If(m_DataSetInfo.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue)
                                .RetiroAORESRetInt = If(m_DataSetInfo.HeaderTable.Rows(i)("RetiroAORESRetI") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("RetiroAORESRetI"), "SI", "NO"), "NO")
                                .SistFinanciero = If(m_DataSetInfo.HeaderTable.Rows(i)("Sistemafinancie") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("Sistemafinancie"), "SI", "NO"), "NO")
                            End With
                            'Agregar las entradas de complenetos 
                            If comp.MontIntNominal <> Decimal.MinValue Then
                                ' An Intereses row is added only when MontIntNominal was present.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Arrendamientop en fideicomiso
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_ArrendamientoenFideicomisoBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                .DeduccCorresp = If(m_DataSetInfo.HeaderTable.Rows(i)("DeduccCorresp") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("DeduccCorresp"), Decimal.MinValue)
                                .DescrMontOtrosConceptDistr = If(m_DataSetInfo.HeaderTable.Rows(i)("DescrMontOtrosC") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("DescrMontOtrosC"), String.Empty)
                                .MontOtrosConceptDistr = If(m_DataSetInfo.HeaderTable.Rows(i)("MontOtrosConcep") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontOtrosConcep"), Decimal.MinValue)
                                .MontResFiscDistFibras = If(m_DataSetInfo.HeaderTable.Rows(i)("MontResFiscDist") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontResFiscDist"), Decimal.MinValue)
                                .MontTotRet = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotRet") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotRet"), Decimal.MinValue)
                                .PagProvEfecPorFiduc = If(m_DataSetInfo.HeaderTable.Rows(i)("PagProvEfecPorF") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("PagProvEfecPorF"), Decimal.MinValue)
                                .RendimFideicom = If(m_DataSetInfo.HeaderTable.Rows(i)("RendimFideicom") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("RendimFideicom"), Decimal.MinValue)
                            End With
                            'Agregar las entradas de complenetos 
                            If comp.PagProvEfecPorFiduc <> Decimal.MinValue Then
                                ' A fideicomiso rental row is added only when PagProvEfecPorFiduc
                                ' was present.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Pagos a Extranjeros
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_PagosaExtranjerosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.PagosaextranjerosEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                ' EsBenefEfectDelCobro is always "SI" or "NO" at this point, never
                                ' empty. NoBeneficiario is therefore built exactly when
                                ' PaisDeResidPara has a value, and Beneficiario only when it does
                                ' not.
                                .EsBenefEfectDelCobro = If(m_DataSetInfo.HeaderTable.Rows(i)("EsBenefEfectDelCobro") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("EsBenefEfectDelCobro"), "SI", "NO"), "NO")
                                .NoBeneficiario = If(String.IsNullOrEmpty(.EsBenefEfectDelCobro) OrElse m_DataSetInfo.HeaderTable.Rows(i)("PaisDeResidPara") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.PENoBeneficiarioEntity() With _
                                 {
                                    .ConceptoPago = If(m_DataSetInfo.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("ConceptoPago"), String.Empty),
                                    .DescripcionConcepto = If(m_DataSetInfo.HeaderTable.Rows(i)("DescripcionConc") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("DescripcionConc"), String.Empty),
                                     .PaisDeResidParaEfecFisc = If(m_DataSetInfo.HeaderTable.Rows(i)("PaisDeResidPara") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("PaisDeResidPara"), String.Empty)
                                 }, Nothing)
                                ' Beneficiario fills ConceptoPago and DescripcionConcepto from the
                                ' same columns as NoBeneficiario, so whichever node is built
                                ' carries the payment concept.
                                .Beneficiario = If(.NoBeneficiario Is Nothing, New CFDLib.Entities.Retenciones.Complemento.PEBeneficiarioEntity() With
                                {
                                     .ConceptoPago = If(m_DataSetInfo.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("ConceptoPago"), String.Empty),
                                     .DescripcionConcepto = If(m_DataSetInfo.HeaderTable.Rows(i)("DescripcionConc") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("DescripcionConc"), String.Empty),
                                     .CURP = If(m_DataSetInfo.HeaderTable.Rows(i)("CURP") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("CURP"), String.Empty),
                                     .NomDenRazSocB = If(m_DataSetInfo.HeaderTable.Rows(i)("NomDenRazSocB") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("NomDenRazSocB"), String.Empty),
                                     .RFC = If(m_DataSetInfo.HeaderTable.Rows(i)("RFC") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("RFC"), String.Empty)
                                 }, Nothing)
                            End With
                            'Agregar las entradas de complenetos 
                            If comp.NoBeneficiario IsNot Nothing OrElse (comp.Beneficiario IsNot Nothing AndAlso Not String.IsNullOrEmpty(comp.Beneficiario.NomDenRazSocB)) Then
                                ' A foreign-payment row is added when it has the non-beneficiary
                                ' node, or a beneficiary with a name.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Premios 
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_PremiosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.PremiosEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                .EntidadFederativa = If(m_DataSetInfo.HeaderTable.Rows(i)("EntidadFederati") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("EntidadFederati"), String.Empty)
                                ' The three payment amounts keep Decimal.MinValue when null, even
                                ' in rows that are kept because EntidadFederativa has a value.
                                .MontTotPago = If(m_DataSetInfo.HeaderTable.Rows(i)("Montopagado") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Montopagado"), Decimal.MinValue)
                                .MontTotPagoExent = If(m_DataSetInfo.HeaderTable.Rows(i)("Montoexcento") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Montoexcento"), Decimal.MinValue)
                                .MontTotPagoGrav = If(m_DataSetInfo.HeaderTable.Rows(i)("Montogravado") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Montogravado"), Decimal.MinValue)
                            End With
                            'Agregar las entradas de complenetos 
                            If Not String.IsNullOrEmpty(comp.EntidadFederativa) Then
                                ' Premios rows are added only when EntidadFederativa has a value.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Fideicomiso no Empresarial
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_FideicomisoNoEmpresarialBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.FideicomisonoempresarialEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                ' Each of the three nodes exists only when its own amount column
                                ' has a value. MontTotEgresPer controls outflows, MontTotEntradas
                                ' inflows, and MontRetRelPagFi the retention node.
                                .DeduccOSalidas = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotEgresPer") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.DeduccOSalidasEntity() With _
                                 {
                                        .IntegracEgresos = New CFDLib.Entities.Retenciones.Complemento.IntegracEgresosEntity() With _
                                    {
                                                                                                                   .Concepto = If(m_DataSetInfo.HeaderTable.Rows(i)("ConceptoEgresos") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("ConceptoEgresos"), String.Empty)
                                                                                                               },
                                        .MontTotEgresPeriodo = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotEgresPer") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotEgresPer"), Decimal.MinValue),
                                        .PartPropDelFideicom = If(m_DataSetInfo.HeaderTable.Rows(i)("PartPropDelFide") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("PartPropDelFide"), Decimal.MinValue),
                                        .PropDelMontTot = If(m_DataSetInfo.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue)
                                    }, Nothing)
                                ' The PropDelMontTot column feeds the PropDelMontTot of both this
                                ' node and DeduccOSalidas, so one stored value fills both when
                                ' both nodes exist.
                                .IngresosOEntradas = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotEntradas") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.IngresosOEntradasEntity() With _
                                 {
                                        .IntegracIngresos = New CFDLib.Entities.Retenciones.Complemento.IntegracIngresosEntity() With _
                                    {
                                    .Concepto = If(m_DataSetInfo.HeaderTable.Rows(i)("ConceptoIngresos") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("ConceptoIngresos"), String.Empty)
                                    },
                                        .MontTotEntradasPeriodo = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotEntradas") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotEntradas"), Decimal.MinValue),
                                        .PartPropAcumDelFideicom = If(m_DataSetInfo.HeaderTable.Rows(i)("PartPropAcumDel") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("PartPropAcumDel"), Decimal.MinValue),
                                        .PropDelMontTot = If(m_DataSetInfo.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue)
                                    }, Nothing)
                                .RetEfectFideicomiso = If(m_DataSetInfo.HeaderTable.Rows(i)("MontRetRelPagFi") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.RetEfectFideicomisoEntity() With _
                                 {
                                        .DescRetRelPagFideic = If(m_DataSetInfo.HeaderTable.Rows(i)("DescRetRelPagFi") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("DescRetRelPagFi"), String.Empty),
                                        .MontRetRelPagFideic = If(m_DataSetInfo.HeaderTable.Rows(i)("MontRetRelPagFi") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontRetRelPagFi"), Decimal.MinValue)
                                    }, Nothing)
                            End With
                            'Agregar las entradas de complenetos 
                            If Not (comp.DeduccOSalidas Is Nothing AndAlso comp.IngresosOEntradas Is Nothing) OrElse Not comp.RetEfectFideicomiso Is Nothing Then
                                ' A row is added when at least one of the three nodes exists.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Plaens de Retiro 
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_PlanesDeRetiroBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.PlanesderetiroEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                ' Unlike Intereses, a null yes/no column here gives an empty
                                ' string instead of "NO".
                                .HuboRetirosAnioInmAnt = If(m_DataSetInfo.HeaderTable.Rows(i)("HuRetAnioInmAnt") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("HuRetAnioInmAnt"), "SI", "NO"), String.Empty)
                                .HuboRetirosAnioInmAntPer = If(m_DataSetInfo.HeaderTable.Rows(i)("HuRetAnioAntPer") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("HuRetAnioAntPer"), "SI", "NO"), String.Empty)
                                .MontIntRealesDevengAniooInmAnt = If(m_DataSetInfo.HeaderTable.Rows(i)("MontIntRealesDe") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontIntRealesDe"), Decimal.MinValue)
                                .MontTotAportAnioInmAnterior = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotAportAni") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotAportAni"), Decimal.MinValue)
                                .MontTotExedenteAnioInmAnt = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotExedente") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotExedente"), Decimal.MinValue)
                                .MontTotExentRetiradoAnioInmAnt = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotExentRet") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotExentRet"), Decimal.MinValue)
                                .MontTotRetiradoAnioInmAnt = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotRetirado") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotRetirado"), Decimal.MinValue)
                                .MontTotRetiradoAnioInmAntPer = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotRetAnInA") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotRetAnInA"), Decimal.MinValue)
                                .SistemaFinanc = If(m_DataSetInfo.HeaderTable.Rows(i)("SistemaFinanc") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("SistemaFinanc"), "SI", "NO"), String.Empty)
                            End With
                            'Agregar las entradas de complenetos 
                            If comp.MontIntRealesDevengAniooInmAnt <> Decimal.MinValue Then
                                ' Planes de retiro rows are added only when
                                ' MontIntRealesDevengAniooInmAnt was present.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Intereses Hitecarios 
                    m_DataSetInfo = Nothing

                    m_DataSetInfo = New CLS_BookDataset(CLS_InteresesHipotecariosBAL.BookName, String.Format("{0} = {1}", "NoRetencin", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.IntereseshipotecariosEntity()

                            With comp
                                ' This book keeps its version in the column named Versoin.
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Versoin") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Versoin"), "1.0")
                                ' CreditoDeInstFi follows the same rule as the retirement-plan
                                ' flags: a null column gives an empty string, not NO.
                                .CreditoDeInstFinanc = If(m_DataSetInfo.HeaderTable.Rows(i)("CreditoDeInstFi") IsNot DBNull.Value, If(m_DataSetInfo.HeaderTable.Rows(i)("CreditoDeInstFi"), "SI", "NO"), String.Empty)
                                .MontTotIntNominalesDev = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotIntNomin") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotIntNomin"), Decimal.MinValue)
                                .MontTotIntNominalesDevYPag = If(m_DataSetInfo.HeaderTable.Rows(i)("MoTotIntNDevYP") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MoTotIntNDevYP"), Decimal.MinValue)
                                .MontTotIntRealPagDeduc = If(m_DataSetInfo.HeaderTable.Rows(i)("MontTotIntRealP") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontTotIntRealP"), Decimal.MinValue)

                                .NumContrato = If(m_DataSetInfo.HeaderTable.Rows(i)("NumContrato") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("NumContrato"), String.Empty)
                                .PropDeducDelCredit = If(m_DataSetInfo.HeaderTable.Rows(i)("PropDeducDelCre") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("PropDeducDelCre"), Decimal.MinValue)
                                .SaldoInsoluto = If(m_DataSetInfo.HeaderTable.Rows(i)("SaldoInsoluto") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("SaldoInsoluto"), Decimal.MinValue)

                            End With
                            'Agregar las entradas de complenetos 
                            If comp.SaldoInsoluto <> Decimal.MinValue Then

                                ' Intereses hipotecarios rows are added only when SaldoInsoluto
                                ' was present.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Operaciones con Derivados 
                    m_DataSetInfo = Nothing

                    ' Derivatives rows are linked through NoVersion. This is the same field given
                    ' as RelationFieldName for that tab in GetOrCreateDefaultIntegrador.
                    m_DataSetInfo = New CLS_BookDataset(CLS_OperacionesConDerivadosBAL.BookName, String.Format("{0} = {1}", "NoVersion", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.OperacionesconderivadosEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                .MontGanAcum = If(m_DataSetInfo.HeaderTable.Rows(i)("MontGanAcum") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontGanAcum"), Decimal.MinValue)
                                .MontPerdDed = If(m_DataSetInfo.HeaderTable.Rows(i)("MontPerdDed") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("MontPerdDed"), Decimal.MinValue)
                            End With
                            'Agregar las entradas de complenetos 
                            If comp.MontGanAcum <> Decimal.MinValue Then
                                ' Derivatives rows are added only when MontGanAcum was present.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If

                    'Obtener Sector Financiero 
                    m_DataSetInfo = Nothing

                    ' Sector financiero is linked through NoRetencion, the other complements
                    ' through NoRetencin, and tax rows through idRet. Each name matches the
                    ' RelationFieldName of the corresponding integrator tab, so the two places
                    ' must change together.
                    m_DataSetInfo = New CLS_BookDataset(CLS_SectorFinacieroBAL.BookName, String.Format("{0} = {1}", "NoRetencion", folio))
                    If (m_DataSetInfo IsNot Nothing) AndAlso m_DataSetInfo.HeaderTable.Rows.Count > 0 Then
                        If retencion.Complementos Is Nothing Then
                            retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        End If
                        For i As Integer = 0 To m_DataSetInfo.HeaderTable.Rows.Count - 1

                            Dim comp As New CFDLib.Entities.Retenciones.Complemento.SectorFinancieroEntity()

                            With comp
                                .Version = If(m_DataSetInfo.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("Version"), "1.0")
                                .DescripFideicom = If(m_DataSetInfo.HeaderTable.Rows(i)("DescripFideicom") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("DescripFideicom"), String.Empty)
                                .IdFideicom = If(m_DataSetInfo.HeaderTable.Rows(i)("IdFideicom") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("IdFideicom"), String.Empty)
                                .NomFideicom = If(m_DataSetInfo.HeaderTable.Rows(i)("NomFideicom") IsNot DBNull.Value, m_DataSetInfo.HeaderTable.Rows(i)("NomFideicom"), String.Empty)
                            End With
                            'Agregar las entradas de complenetos 
                            If Not String.IsNullOrEmpty(comp.IdFideicom) Then
                                ' Sector financiero rows are added only when IdFideicom has a
                                ' value.
                                retencion.Complementos.Add(comp)
                            End If
                        Next
                    End If
                End If
            End If
            ' Complementos stays Nothing when no complement row passed its filter, and
            ' ImpuestosRetenidos stays Nothing without tax rows, so callers cannot assume either
            ' list exists.
            Return retencion
        End Function

        ''' <summary>
        ''' Creates or updates a view over the book template's fields. When a template named
        ''' ViewName already exists, its Id is reused, so Save updates that view instead of adding a
        ''' second one. Field visibility is set only for RetencionGeneradaView; any other name keeps
        ''' the template's settings.
        ''' </summary>
        Public Function GetOrCreateView(ByVal ViewName As String) As Integer
            Try
                Dim vwBAL As New CoreFoundation.eBook.BusinessLayer.CLS_View
                Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                ' The book is looked up by name and used without a check. A missing book ends in
                ' the Catch below and is rethrown with this method's name.
                Dim bookInfo As CLS_BookInfo = bookBAL.GetBook(m_BookName)
                Dim plantilla As New CoreFoundation.eBook.BusinessLayer.CLS_Template(bookInfo.TemplateId)
                ' A template looked up by the view name tells whether the view already exists: an
                ' Id above zero means it does, and that Id is then reused.
                Dim vwPlantilla As New CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName)


                vwBAL.Description = ViewName
                ' Each call copies the template's current fields, so running this again after the
                ' book template changes brings the view's field list in line with it.
                vwBAL.Fields = plantilla.Fields
                vwBAL.BookId = bookInfo.Id
                vwBAL.ParentTemplate = bookInfo.TemplateId

                If (Not vwPlantilla Is Nothing) And vwPlantilla.Id > 0 Then
                    vwBAL.Id = vwPlantilla.Id
                End If

                ' These names must match FieldName values in GetTemplateFieldCollection.
                Dim serie As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("serie", "E")
                Dim Folio As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("Folio", "E")
                Dim NacionalidadRec As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("NacionalidadRec", "E")
                Dim CurpReceptor As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("CurpReceptor", "E")
                Dim RFCReceptor As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("RFCReceptor", "E")
                Dim RaznSocialRecep As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("RaznSocialRecep", "E")
                Dim Registrodeident As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("Registrodeident", "E")
                Dim CURPE As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("CURPE", "E")
                Dim FechaExp As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("FechaExp", "E")

                Dim isGenerated As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = vwBAL.Fields.GetField("isGenerated", "E")

                ' GetField results are dereferenced only in the RetencionGeneradaView case. A
                ' field missing from the template fails there and is rethrown by the Catch, while
                ' other view names never touch these variables.
                Select Case ViewName
                    Case m_ViewName
                        ' Only serie, Folio, RaznSocialRecep and FechaExp are shown. The receiver
                        ' identity fields, CURPE and isGenerated are hidden, and fields not named
                        ' here keep the Hide value copied from the template, so uuid and xml stay
                        ' hidden.
                        CURPE.Hide = True
                        Folio.Hide = False
                        serie.Hide = False
                        NacionalidadRec.Hide = True
                        CurpReceptor.Hide = True
                        RFCReceptor.Hide = True
                        RaznSocialRecep.Hide = False
                        Registrodeident.Hide = True
                        FechaExp.Hide = False
                        isGenerated.Hide = True

                End Select
                ' Returns the Id given by Save.
                Return vwBAL.Save


            Catch ex As Exception
                Dim m_Message As String = String.Format("CLS_RetencionesBAL.GetOrCreateView: {0}", ex.Message)
                ' Unlike CreateCfdWithLorvavexLibrary2, this method keeps the original exception
                ' as InnerException.
                Throw New Exception(m_Message, ex)
            End Try

        End Function
#End Region

#Region " Metodos para el manejo de las retenciones emitidas "
        ''' <summary>
        ''' Cancels a stamped withholding with the configured provider and marks it cancelled in the
        ''' book. Only ComercioDigital, SolucionFactible and InvoiceOne are handled. Any other
        ''' provider throws before the record is touched.
        ''' </summary>
        Public Function CancelarRetencion(RetencionInfo As CFDLib.Entities.Retenciones.RetencionesEntity) As String
            Dim result As String = ""

            Dim configBal As New CLS_GeneralConfigBAL
            ' The general configuration is loaded fresh here instead of using gGeneralConfig, so a
            ' configuration change saved since the last stamp is seen by cancellation.
            Dim generalConfig As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = configBal.LoadGeneralConfiguracion

            ' Cancellation is refused when the configuration is in test mode.
            If (Not generalConfig Is Nothing AndAlso Not generalConfig.CFDIEnProduccion) Then
                Throw New Exception("No es posible cancelar en modo de pruebas.")
            End If

            'Obtener el Emisor 
            Dim compania As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim emisorInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = compania.GetCompaniaInfo
            ' The issuer RFC sent to the provider comes from company data and overwrites
            ' Emisor.RFCEmisor on the passed entity. Emisor therefore has to exist on that entity,
            ' as it does for any record GetRetencion found.
            RetencionInfo.Emisor.RFCEmisor = emisorInfo.Rfc

            Dim certificadoBal As New CLS_CertificadoBAL
            ' The certificate is chosen for the record's FechaExp. Its key, certificate and
            ' password, or the PFX for InvoiceOne, are passed to the provider.
            Dim certificado As CLS_CertificadoInfo = certificadoBal.GetCertificadoActivo(RetencionInfo.Retenciones.FechaExp)

            Dim generalConfigBal As New CLS_GeneralConfigBAL
            Dim configPacBal As New CLS_ConfiguracionPacBAL
            ' PAC credentials are loaded whatever the provider, but only two of the three
            ' supported cases read them. The first case sends only the certificate files and
            ' password.
            Dim configPacInfo As CLS_ConfiguracionPacInfo = configPacBal.GetConfiguracionPAC

            ' The same RetencionHandler type that seals documents in CreateCfdWithLorvavexLibrary2
            ' performs each cancellation call here.
            Dim comercioDigitalProxy As New CFDLib.Bussines.RetencionHandler
            Dim cancelaciones As String = ""

            Select Case generalConfig.PSECFDI
                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.ComercioDigital
                    ' Key bytes, certificate bytes and the certificate password are sent directly.
                    ' Nothing is restored to TempPath for cancellation, unlike stamping.
                    cancelaciones = comercioDigitalProxy.ComercioDigitalCancelaCFDIRetencion(RetencionInfo.Emisor.RFCEmisor, RetencionInfo.Retenciones.UUID, certificado.Password, certificado.KeyFileBytes, certificado.CetificateFileBytes, generalConfig.CFDIEnProduccion)
                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                    ' The argument order differs from the previous case: PAC user and password
                    ' come first, then the certificate password, the issuer RFC and the UUID, then
                    ' the two file byte arrays and the production flag.
                    cancelaciones = comercioDigitalProxy.SolucionFactibleCancelarCFDIRetencion(configPacInfo.Usuario, configPacInfo.Password, certificado.Password, RetencionInfo.Emisor.RFCEmisor, RetencionInfo.Retenciones.UUID, certificado.KeyFileBytes, certificado.CetificateFileBytes, generalConfig.CFDIEnProduccion)
                Case CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                    ' InvoiceOne takes an array of UUIDs; this one-element array cancels only this
                    ' record.
                    Dim UUIDS As String() = {RetencionInfo.Retenciones.UUID}
                    ' This case signs with the certificate's PFX file and its own PfxPassword
                    ' instead of the separate key and certificate bytes.
                    cancelaciones = comercioDigitalProxy.InvoiceOneCancelaCFDIRetencion(configPacInfo.Usuario, configPacInfo.Password, RetencionInfo.Emisor.RFCEmisor, UUIDS, certificado.PfxFile, certificado.PfxPassword)
                Case Else
                    Throw New Exception("PAC no soportado por el momento")
            End Select

            ' The record is marked cancelled whenever the provider call returns without throwing.
            ' The text the provider returns is handed back to the caller without being examined.
            ' IsCancelledSAT is set together with IsCancelled and CancelledOn.
            RetencionInfo.Retenciones.CancelledOn = Now
            RetencionInfo.Retenciones.IsCancelled = True
            RetencionInfo.Retenciones.IsCancelledSAT = True

            ' Uses the class's own DAL, so the ConnectionString set on this instance applies.
            m_RetencionesDAL.UpdateEstatusCancelado(RetencionInfo.Retenciones)

            Return cancelaciones
        End Function

        Public Function RetryCancelarRetencion(RetencionInfp As CFDLib.Entities.Retenciones.RetencionesEntity) As Integer
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the Id of the "Retenciones Emitidas" filter on the capture book, creating it
        ''' once. The lookup key is the template Id plus the description, so renaming FilterName
        ''' creates a second filter on the next call.
        ''' </summary>
        Public Function GetOrCreateretencionesFilter() As Integer
            Dim m_FilterId As Integer = 0


            ' The filter hangs off the capture book's template, found here by book name. That
            ' template's Id becomes the filter's TemplateId.
            Dim bookinfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template(m_BookName)

            If bookinfo IsNot Nothing AndAlso bookinfo.Id > 0 Then

                Dim FilterName As String = "Retenciones Emitidas"
                ' This object is first the search pattern, with only TemplateId and
                ' FilterDescription set. When nothing matches, the same object is filled in and
                ' saved as the new filter.
                Dim filtroRetencionesEmitidas As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters

                With filtroRetencionesEmitidas
                    .TemplateId = bookinfo.Id
                    .FilterDescription = FilterName

#Region "Buscar si existe"

                    Dim col As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(filtroRetencionesEmitidas)

                    If col Is Nothing OrElse col.Count = 0 Then

#Region "Agrear FIltro por fechas"

                        ' The two date questions supply @INITIALDATE and @FINALDATE. These names
                        ' must match the variables used in FilterSelection below.
                        If .FilterCollection Is Nothing Then
                            .FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                        End If
                        ' Both questions point at the same FechaExp field in the header section;
                        ' only the operator, prompt and variable name differ.
                        .FilterCollection.Add(New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail() With
                                                                    {
                                                                        .Ask = True,
                                                                        .FieldBookType = "FECHA",
                                                                        .FieldDescription = "Fecha Inicial",
                                                                        .FieldName = "FechaExp",
                                                                        .Obligatorio = True,
                                                                        .Operator = ">=",
                                                                        .SectionType = "E",
                                                                        .VariableName = "@INITIALDATE"
                                                                        })


                        .FilterCollection.Add(New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail() With
                           {
                                                                        .Ask = True,
                                                                        .FieldBookType = "FECHA",
                                                                        .FieldDescription = "Fecha Final",
                                                                        .FieldName = "FechaExp",
                                                                        .Obligatorio = True,
                                                                        .Operator = "<=",
                                                                        .SectionType = "E",
                                                                        .VariableName = "@FINALDATE"
                                                                        })

                        ' The filter keeps only generated records with a document number, issued
                        ' between the two dates asked for. DATEADD(DD, DATEDIFF(DD, 0, x), 0)
                        ' truncates each value to midnight, so both ends include the whole day. A
                        ' record issued at 18:30 on the final date still matches.
                        .FilterSelection = String.Format("isnull({0},0) = 1 and {1} > 0 and DATEADD(DD, DATEDIFF(DD, 0, {2}), 0) BETWEEN DATEADD(DD, DATEDIFF(DD, 0, @INITIALDATE), 0) AND DATEADD(DD, DATEDIFF(DD, 0, @FINALDATE), 0)",
                                                                             "isGenerated",
                                                                             "num_doc",
                                                                             "FechaExp")
                        .ModifiedQuery = True
#End Region

#Region " Guardar el filtro"

                        ' Save returns the new filter's Id, which GetOrCreateSubset stores as its
                        ' subset's FilterId.
                        m_FilterId = .Save

#End Region
                    Else
                        ' When several filters share this template and description, the first one
                        ' returned is used and the rest are left as they are.
                        m_FilterId = col(0).FilterId
                    End If

#End Region
                End With
            Else
                ' A missing template throws instead of returning 0. GetOrCreateSubset calls this
                ' method only after it has found the view and does not catch the exception.
                Throw New Exception(String.Format("No fue posible encontra la plantilla del book {0}", m_BookName))
            End If
            Return m_FilterId
        End Function


        ''' <summary>
        ''' Same pattern for "Retenciones Generadas", which lists records not yet stamped.
        ''' isnull(...,0) = 0 makes a null isGenerated count as not generated. No questions are
        ''' added, so the detail collection stays empty.
        ''' </summary>
        Public Function GetOrCreatePreRetencionesFilter() As Integer
            Dim m_FilterId As Integer = 0


            Dim bookinfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template(m_BookName)

            If bookinfo IsNot Nothing AndAlso bookinfo.Id > 0 Then

                Dim FilterName As String = "Retenciones Generadas"
                Dim filtroRetencionesEmitidas As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters

                With filtroRetencionesEmitidas
                    .TemplateId = bookinfo.Id
                    .FilterDescription = FilterName

                    Dim col As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(filtroRetencionesEmitidas)

                    If col Is Nothing OrElse col.Count = 0 Then

#Region "Agrear FIltro por fechas"

                        If .FilterCollection Is Nothing Then
                            .FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                        End If


                        ' With this condition, a row with isGenerated null and num_doc 7 is
                        ' listed, while a row with isGenerated 1, or one with num_doc 0, is not.
                        .FilterSelection = String.Format("isnull({0},0) = 0 and {1} > 0 ",
                                                             "isGenerated",
                                                             "num_doc")
                        .ModifiedQuery = True
#End Region

#Region " Guardar el filtro"

                        m_FilterId = .Save

#End Region
                    Else
                        ' As with the emitted filter, the first match is returned and no
                        ' duplicates are removed.
                        m_FilterId = col(0).FilterId
                    End If
                End With
            Else
                Throw New Exception(String.Format("No fue posible encontra la plantilla del book {0}", m_BookName))
            End If
            Return m_FilterId
        End Function

#End Region

#Region " Compliento y validación de los datos comunes del comprobante del retenciones"

        ''' <summary>
        ''' Wraps the record for stamping and fills the issuer's legal name and RFC from the company
        ''' data. The issuer's name and RFC therefore never come from the captured row; CURPE is the
        ''' only issuer field read from the book.
        ''' </summary>
        Public Function ComplementRetencion(ByVal Op_Info As CFDLib.Entities.Retenciones.RetencionesEntity,
                                           ByVal m_CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                                           ) As CFDLib.Entities.Retenciones.RetencionesEntity
            ' m_CompaniaInfo must not be Nothing; CreateCfdWithLorvavexLibrary2 checks that before
            ' calling.
            Dim opInfo As New CFDLib.Entities.Retenciones.RetencionesEntity
            opInfo.Complementos = Op_Info.Complementos
            opInfo.Periodo = Op_Info.Periodo
            ' The new entity shares Retenciones, Emisor, Receptor, Periodo, Totales and
            ' Complementos with the argument instead of copying them. Whatever
            ' CreateCfdWithLorvavexLibrary2 later writes into Retenciones is therefore visible
            ' through the caller's own object, even though the parameter is ByVal and is
            ' reassigned. That includes XML, UUID, FechaTimbrado, serie, folio, certificate and
            ' the SAT seal.
            opInfo.Retenciones = Op_Info.Retenciones
            opInfo.Emisor = Op_Info.Emisor
            ' These two assignments also overwrite the legal name and RFC on the caller's Emisor,
            ' since it is the same instance. Emisor must not be Nothing here. GetRetencion always
            ' sets it when the header row exists.
            opInfo.Emisor.NomDenRazSocE = m_CompaniaInfo.RazonSocial
            opInfo.Emisor.RFCEmisor = m_CompaniaInfo.Rfc
            opInfo.Receptor = Op_Info.Receptor
            opInfo.Totales = Op_Info.Totales

            Return opInfo

        End Function

#End Region
#Region "Integrador de retenciones"

        ''' <summary>
        ''' Returns the default integrator for the withholding book, creating it with its subset and
        ''' tabs on first use. The subset link and tabs are added only in that creation path; an
        ''' integrator that already exists is returned unchanged. Returns Nothing when the book does
        ''' not exist.
        ''' </summary>
        Public Function GetOrCreateDefaultIntegrador() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
            Dim m_ConfigInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = Nothing

            Dim IntegradorBAL As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
            ' The lookup uses the m_DefaultIntegradorCode constant. An object may come back with
            ' Id 0, and in that case it is reused as the entity to fill and save instead of a new
            ' one.
            Dim m_IntegradorInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = IntegradorBAL.GetEntityObject(m_DefaultIntegradorCode)

            If Not m_IntegradorInfo Is Nothing AndAlso m_IntegradorInfo.Id > 0 Then
                m_ConfigInfo = m_IntegradorInfo
            Else
                Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim bookId As Integer = bookBAL.GetId(m_BookName)
                If bookId > 0 Then
                    If m_IntegradorInfo Is Nothing Then
                        m_IntegradorInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
                    End If

                    With m_IntegradorInfo
                        .BookId = bookId
                        .Clave = m_DefaultIntegradorCode
                        .Descripcion = "Integrador default del sistema para ver Retenciones."
                        .Nombre = "Integrador Retenciones"
                        .ScheduleId = 0
                        .UsarAgenda = False
                    End With

                    ' The saved Id is needed first, because the subset link and every tab below
                    ' reference it.
                    m_IntegradorInfo.Id = IntegradorBAL.Save(m_IntegradorInfo)

#Region " Vincular un subconjunto al integrador "
                    ' The linked subset lists records not yet stamped; see
                    ' GetOrCreateDefaultSubset.
                    Dim SubSetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = GetOrCreateDefaultSubset()

                    Dim SubConjuntoBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubConjuntosIntegradorBAL
                    Dim SubConjuntoInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubConjuntosIntegradorInfo()

                    With SubConjuntoInfo
                        .IntegradorId = m_IntegradorInfo.Id
                        .SubconjuntoId = SubSetInfo.Id
                        ' SubconjuntoName is copied from the subset's Title when the link is made,
                        ' and this method never revisits an existing link.
                        .SubconjuntoName = SubSetInfo.Title
                    End With

                    ' The link is saved without a lookup, because this code runs only right after
                    ' the integrator itself was saved for the first time.
                    SubConjuntoBAL.Save(SubConjuntoInfo)
#End Region

#Region " Agregar la pestaña para la tabla ImpRetenidos "

                    ' Each tab is added only when its book exists and this integrator has no tab
                    ' for that book yet. The lookup is by BookId and IdConfiguracion.
                    Dim retId As Integer = bookBAL.GetId(CLS_Retencion_ImpRetenidosBAL.BookName)
                    If retId > 0 Then

                        Dim pestañaPrincBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        ' The Info object serves first as the FindBy pattern, with BookId and
                        ' IdConfiguracion only, and is then filled and saved. The same pattern
                        ' repeats for the other eleven tabs below.
                        Dim pestañaPrinc As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal.FindBy(pestañaPrinc)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc
                                .BookId = retId
                                .IdConfiguracion = m_IntegradorInfo.Id
                                ' OrderIndex runs 1 to 12 in the order the tabs are added here.
                                ' ImpRetenidos is the only OneToMany relation, since one
                                ' withholding can carry several retained taxes.
                                .OrderIndex = 1
                                .PageDescription = "Pestaña de Impuestos Retenidos en la Retencion."
                                .PageName = "Impuestos Retenidos"
                                .RelationFieldName = "idRet"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToMany
                            End With
                            Dim id = pestañaPrincBal.Save(pestañaPrinc)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Arrendamiento en Fideicomiso "

                    ' Each tab book is found through the BookName constant of its complement BAL.
                    ' GetRetencion reads from the same constants, so renaming a book's constant
                    ' affects both places together.
                    Dim retId2 As Integer = bookBAL.GetId(CLS_ArrendamientoenFideicomisoBAL.BookName)
                    If retId2 > 0 Then

                        Dim pestañaPrincBal2 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc2 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId2,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal2.FindBy(pestañaPrinc2)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc2
                                .BookId = retId2
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 2
                                .PageDescription = "Pestaña de complemento Arrendamiento en Fideicomiso."
                                .PageName = "Arrendamiento en Fideicomiso"
                                ' RelationFieldName must match the column GetRetencion filters on
                                ' for the same book.
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal2.Save(pestañaPrinc2)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Dividendos "

                    Dim retId3 As Integer = bookBAL.GetId(CLS_DividendosBAL.BookName)
                    If retId3 > 0 Then

                        Dim pestañaPrincBal3 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc3 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId3,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal3.FindBy(pestañaPrinc3)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc3
                                .BookId = retId3
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 3
                                .PageDescription = "Pestaña de complemento Dividendos."
                                .PageName = "Dividendos"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal3.Save(pestañaPrinc3)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Enajenacion de Acciones "

                    Dim retId4 As Integer = bookBAL.GetId(CLS_EnajenaciondeAccionesBAL.BookName)
                    If retId4 > 0 Then

                        Dim pestañaPrincBal4 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc4 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId4,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal4.FindBy(pestañaPrinc4)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc4
                                .BookId = retId4
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 4
                                .PageDescription = "Pestaña de complemento Enajenacion de Acciones."
                                .PageName = "Enajenacion de Acciones"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal4.Save(pestañaPrinc4)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Fideicomiso no Empresarial "

                    Dim retId5 As Integer = bookBAL.GetId(CLS_FideicomisoNoEmpresarialBAL.BookName)
                    If retId5 > 0 Then

                        Dim pestañaPrincBal5 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc5 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId5,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal5.FindBy(pestañaPrinc5)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc5
                                .BookId = retId5
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 5
                                .PageDescription = "Pestaña de complemento Fideicomiso no Empresarial."
                                .PageName = "Fideicomiso no Empresarial"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal5.Save(pestañaPrinc5)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Intereses "

                    Dim retId6 As Integer = bookBAL.GetId(CLS_InteresesBAL.BookName)
                    If retId6 > 0 Then

                        Dim pestañaPrincBal6 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc6 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId6,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal6.FindBy(pestañaPrinc6)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc6
                                .BookId = retId6
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 6
                                .PageDescription = "Pestaña de complemento Intereses"
                                .PageName = "Intereses"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal6.Save(pestañaPrinc6)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Intereses Hipotecarios "

                    Dim retId7 As Integer = bookBAL.GetId(CLS_InteresesHipotecariosBAL.BookName)
                    If retId7 > 0 Then

                        Dim pestañaPrincBal7 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc7 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId7,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal7.FindBy(pestañaPrinc7)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc7
                                .BookId = retId7
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 7
                                .PageDescription = "Pestaña de complemento Intereses Hipotecarios"
                                .PageName = "Intereses Hipotecarios"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal7.Save(pestañaPrinc7)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Operacions con Derivados "

                    Dim retId8 As Integer = bookBAL.GetId(CLS_OperacionesConDerivadosBAL.BookName)
                    If retId8 > 0 Then

                        Dim pestañaPrincBal8 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc8 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId8,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal8.FindBy(pestañaPrinc8)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc8
                                .BookId = retId8
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 8
                                .PageDescription = "Pestaña de complemento Operaciones con Derivados"
                                .PageName = "Operaciones con Derivados"
                                .RelationFieldName = "NoVersion"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal8.Save(pestañaPrinc8)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Pagos a Extranjeros "

                    Dim retId9 As Integer = bookBAL.GetId(CLS_PagosaExtranjerosBAL.BookName)
                    If retId9 > 0 Then

                        Dim pestañaPrincBal9 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc9 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId9,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal9.FindBy(pestañaPrinc9)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc9
                                .BookId = retId9
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 9
                                .PageDescription = "Pestaña de complemento Pagos a Extranjeros"
                                .PageName = "Pagos a Extranjeros"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal9.Save(pestañaPrinc9)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Planes de Retiro "

                    Dim retId10 As Integer = bookBAL.GetId(CLS_PlanesDeRetiroBAL.BookName)
                    If retId10 > 0 Then

                        Dim pestañaPrincBal10 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc10 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId10,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal10.FindBy(pestañaPrinc10)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc10
                                .BookId = retId10
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 10
                                .PageDescription = "Pestaña de complemento Planes de Retiro"
                                .PageName = "Planes de Retiro"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal10.Save(pestañaPrinc10)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Premios "

                    Dim retId11 As Integer = bookBAL.GetId(CLS_PremiosBAL.BookName)
                    If retId11 > 0 Then

                        Dim pestañaPrincBal11 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc11 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId11,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal11.FindBy(pestañaPrinc11)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc11
                                .BookId = retId11
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 11
                                .PageDescription = "Pestaña de complemento Premios"
                                .PageName = "Premios"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal11.Save(pestañaPrinc11)

                        End If
                    End If

#End Region
#Region " Agregar la pestaña para la tabla Sector Financiero "

                    Dim retId12 As Integer = bookBAL.GetId(CLS_SectorFinacieroBAL.BookName)
                    If retId12 > 0 Then

                        Dim pestañaPrincBal12 As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                        Dim pestañaPrinc12 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo With
                            {
                            .BookId = retId12,
                            .IdConfiguracion = m_IntegradorInfo.Id
                            }
                        Dim pestañas = pestañaPrincBal12.FindBy(pestañaPrinc12)
                        If pestañas Is Nothing OrElse pestañas.Count <= 0 Then

                            With pestañaPrinc12
                                .BookId = retId12
                                .IdConfiguracion = m_IntegradorInfo.Id
                                .OrderIndex = 12
                                .PageDescription = "Pestaña de complemento Sector Financiero"
                                .PageName = "Sector Financiero"
                                .RelationFieldName = "NoRetencion"
                                .RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.OneToOne

                            End With
                            Dim id = pestañaPrincBal12.Save(pestañaPrinc12)

                        End If
                    End If
                    ' m_ConfigInfo is set only after all tabs. If a tab save throws, the
                    ' integrator is already saved; the next call finds it by code and returns it
                    ' unchanged, without adding the missing tabs.
                    m_ConfigInfo = m_IntegradorInfo
#End Region

                Else

                End If
            End If

            Return m_ConfigInfo

        End Function

        ''' <summary>
        ''' Returns the subset keyed by eSubconjuntoretenciones, creating it when missing. It allows
        ''' new and edited records and uses the not-yet-stamped filter. Returns Nothing when the
        ''' book does not exist.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim SubconjuntoInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing


            Dim subcojuntoBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim m_SubSetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            ' Any non-Nothing result is returned as is; unlike the integrator lookup, its Id is
            ' not tested.
            m_SubSetInfo = subcojuntoBal.GetSubSetConfiguration(m_DefaultSubsetCode)

            If Not m_SubSetInfo Is Nothing Then
                SubconjuntoInfo = m_SubSetInfo
            Else
                Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim bookId As Integer = bookBAL.GetId(m_BookName)
                If bookId > 0 Then
                    m_SubSetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()

                    With m_SubSetInfo
                        .AllowEdit = True
                        .AllowNew = True
                        .Code = m_DefaultSubsetCode
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .SourceId = bookId
                        ' This subset is sourced on the capture book itself, whereas
                        ' GetOrCreateSubset sources its subset on the view.
                        .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Book
                        ' GetOrCreateDefaultIntegrador copies this Title into the link's
                        ' SubconjuntoName.
                        .Title = "Retenciones e información de pagos"
                        ' The default subset shows records not yet stamped; GetOrCreateSubset uses
                        ' the emitted-records filter instead.
                        .FilterId = GetOrCreatePreRetencionesFilter()
                    End With

                    ' Save's return value is written back as Id, so the integrator link made right
                    ' after this call receives the real SubconjuntoId.
                    m_SubSetInfo.Id = subcojuntoBal.Save(m_SubSetInfo)
                    SubconjuntoInfo = m_SubSetInfo
                Else

                End If
            End If

            Return SubconjuntoInfo

        End Function

        ''' <summary>
        ''' Returns the subset keyed "SubSet-" plus the view name, for example
        ''' SubSet-RetencionGeneradaView, creating it when missing. It is a multi-select list over
        ''' the view, with new and edit turned off and the emitted-records filter. Returns Nothing
        ''' when the view does not exist yet, so GetOrCreateView has to run first.
        ''' </summary>
        Public Function GetOrCreateSubset(ByVal ViewName As String) As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim SubconjuntoInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing


            Dim subcojuntoBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim m_SubSetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            m_SubSetInfo = subcojuntoBal.GetSubSetConfiguration("SubSet-" & ViewName)

            If Not m_SubSetInfo Is Nothing Then
                SubconjuntoInfo = m_SubSetInfo
            Else
                ' The view is found by name through CLS_Template, the same lookup GetOrCreateView
                ' uses to detect an existing view.
                Dim viewBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName)
                Dim viewId As Integer = viewBAL.Id
                If viewId > 0 Then
                    m_SubSetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()

                    With m_SubSetInfo
                        .Code = "SubSet-" & ViewName
                        .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.View
                        .SourceId = viewId
                        ' Title is the bare view name, while Code carries the SubSet- prefix;
                        ' lookups use Code only.
                        .Title = ViewName
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .AllowNew = False
                        .AllowEdit = False
                        .ReadOnly = False
                        ' Emitted records only, filtered between the two dates asked for.
                        .FilterId = GetOrCreateretencionesFilter()
                        .MultiSelect = True
                    End With

                    m_SubSetInfo.Id = subcojuntoBal.Save(m_SubSetInfo)
                    SubconjuntoInfo = m_SubSetInfo
                Else

                End If
            End If

            Return SubconjuntoInfo

        End Function


#End Region

#Region " Actualizar el Book "
        ''' <summary>
        ''' Attaches help lists to the CveRet, serie and NacionalidadRec fields, and binds CveRet
        ''' and CveDescript to the retention-type table. Fields that are not found are skipped
        ''' silently. The book must exist. Always returns True.
        ''' </summary>
        Public Function VerifyHelpInFields() As Boolean
            Dim BAL As New CLS_TipoRetencion_BAL
            ' The retention-type help is created or fetched before the book lookup, so it exists
            ' even when none of the fields below is found.
            Dim helpId As Integer = BAL.GetOrCreateHelp


            Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
            ' If the book is missing, this method fails here, after the retention-type help has
            ' already been created.
            Dim bookinfo As CLS_BookInfo = bookBAL.GetBook(m_BookName)

            Dim m_FieldBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            m_FieldBAL.FieldName = "CveRet"
            m_FieldBAL.SectionType = "E"
            m_FieldBAL.TemplateId = bookinfo.TemplateId
            ' FindBy matches on FieldName, SectionType and TemplateId. The first match is then
            ' edited and saved, so only that record changes.
            Dim cols = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(m_FieldBAL)

            If Not cols Is Nothing AndAlso cols.Count > 0 Then
                m_FieldBAL = cols.Item(0)
                m_FieldBAL.HelpId = helpId
                m_FieldBAL.Save()
            End If

            Dim serieBal As New CLS_SerieBAL
            Dim serieHelpId As Integer = serieBal.GetOrCreateSeriesRetencionesHelp

            m_FieldBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            m_FieldBAL.FieldName = "serie"
            m_FieldBAL.SectionType = "E"
            m_FieldBAL.TemplateId = bookinfo.TemplateId
            cols = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(m_FieldBAL)

            If Not cols Is Nothing AndAlso cols.Count > 0 Then
                m_FieldBAL = cols.Item(0)
                m_FieldBAL.HelpId = serieHelpId
                m_FieldBAL.Save()
            End If

            Dim NacionalidadBal As New CLS_TipoNacionalidad_BAL
            ' The nationality help goes on NacionalidadRec, the field whose value GetRetencion
            ' compares with NACIONAL to choose the receiver node.
            Dim NacionalidasId As Integer = NacionalidadBal.GetOrCreateHelp

            m_FieldBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            m_FieldBAL.FieldName = "NacionalidadRec"
            m_FieldBAL.SectionType = "E"
            m_FieldBAL.TemplateId = bookinfo.TemplateId
            cols = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(m_FieldBAL)

            If Not cols Is Nothing AndAlso cols.Count > 0 Then
                m_FieldBAL = cols.Item(0)
                m_FieldBAL.HelpId = NacionalidasId
                m_FieldBAL.Save()
            End If


            'Obtener el campo de la Clave de la Retención.
            m_FieldBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' CveRet is looked up again so that the record being edited already carries the HelpId
            ' saved above. CveRet binds to Clave as the key field and CveDescript to Descripcion,
            ' both through the same BAL.
            m_FieldBAL.FieldName = "CveRet"
            m_FieldBAL.SectionType = "E"
            m_FieldBAL.TemplateId = bookinfo.TemplateId
            cols = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(m_FieldBAL)

            If Not cols Is Nothing AndAlso cols.Count > 0 Then
                m_FieldBAL = cols.Item(0)
                m_FieldBAL.BindingField = "Clave"
                ' BindingField must be set before this line, because its value is the argument
                ' GetBindingTable receives.
                m_FieldBAL.BindingTable = BAL.GetBindingTable(m_FieldBAL.BindingField)
                m_FieldBAL.isKeyField = True
                m_FieldBAL.Save()
            End If

            'Obtener el campo de la Descripcion de la Clave.
            m_FieldBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            m_FieldBAL.FieldName = "CveDescript"
            m_FieldBAL.SectionType = "E"
            m_FieldBAL.TemplateId = bookinfo.TemplateId
            cols = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(m_FieldBAL)

            If Not cols Is Nothing AndAlso cols.Count > 0 Then
                m_FieldBAL = cols.Item(0)
                m_FieldBAL.BindingField = "Descripcion"
                m_FieldBAL.BindingTable = BAL.GetBindingTable(m_FieldBAL.BindingField)
                ' isKeyField is set explicitly, so a True left on CveDescript by an earlier save
                ' is cleared.
                m_FieldBAL.isKeyField = False
                m_FieldBAL.Save()
            End If
            Return True
        End Function

#Region " Botones e iconos "
        ''' <summary>
        ''' Adds the "Emitir Retención" button to the main integrator section once. Returns True
        ''' whether or not a button was added, and also when IntegradorId is 0 or less.
        ''' </summary>
        Public Function AddEmitirRetnecionButtonToIntegrador(ByVal IntegradorId As Integer) As Boolean
            Dim m_IconPath As String = ""
            Dim ButonId As Integer = 0
            If IntegradorId > 0 Then

                Dim m_Button As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
                Dim m_ButtonInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()

                With m_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = "Integrador"
                    .ProgramSectionName = "IntegradorPrincipal"
                    .Prompt = "Emitir Retención"

                End With

                ' The lookup key is integrator, program name, section and prompt. Changing a
                ' Prompt text creates a new button on the next run and leaves the old one in
                ' place.
                Dim m_FoundButtons As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo) = m_Button.FindBy(m_ButtonInfo)

                If m_FoundButtons Is Nothing OrElse m_FoundButtons.Count <= 0 Then
                    ' The key fields are assigned again with the same values before saving, so the
                    ' saved button matches the search pattern exactly.
                    With m_ButtonInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = "Integrador"
                        .ProgramSectionName = "IntegradorPrincipal"
                        .Prompt = "Emitir Retención"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Executable
                        .Description = "Mediante esta opción usted podrá timbrar las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        ' The third token differs per button. The other buttons use VERRETENCION,
                        ' VERXMLRETENCION, CANCELARETENCION, EXPORTARXMLRETENCION and
                        ' EXPORTARPDFRETENCION with the same &USR, &PASS and &NUM_DOC tokens.
                        .ExeParameters = "&USR &PASS RETENCION &NUM_DOC"
                        .OptionTypeId = 0
                        .Order = 1
                        .ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Option
                        ' UpdateAfterExecution is set only on this button; the subset buttons
                        ' leave it at its default.
                        .UpdateAfterExecution = True

                    End With
                    m_IconPath = GetResourceIcon_Path("BtnTimbRet")
                    ' When the icon file is missing, the button is saved without an icon.
                    If Not String.IsNullOrEmpty(m_IconPath) AndAlso File.Exists(m_IconPath) Then
                        m_ButtonInfo.IconPath = m_IconPath
                    End If
                    ' Save returns the new button's Id, and UploadIconImageFile needs that Id, so
                    ' the upload has to follow the save.
                    ButonId = m_Button.Save(m_ButtonInfo)
                    m_Button.UploadIconImageFile(ButonId, m_IconPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If

            End If

            Return True
        End Function

        ''' <summary>
        ''' Adds the view, XML, cancel, export-XML and export-PDF buttons to the subset toolbar,
        ''' each only once. Nothing is added unless RetencionGeneradaView already exists and
        ''' IntegradorId is positive. Always returns True.
        ''' </summary>
        Public Function AddVisualizarRPTRetnecionButtonToSubset(ByVal IntegradorId As Integer) As Boolean
            Dim m_IconPath As String = ""
            Dim ButonId As Integer = 0

            Dim bookinfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template(CLS_RetencionesBAL.m_ViewName)

            If bookinfo IsNot Nothing AndAlso bookinfo.Id > 0 AndAlso IntegradorId > 0 Then

                Dim m_Button As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
                Dim m_ButtonInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()

                With m_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    ' ProgramName and the section come from the enum names as text, DocumentBooks
                    ' and Subsets, unlike the integrator button, which uses literal strings.
                    .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                    .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                    .Prompt = "Visualizar Retención"
                End With

                Dim m_FoundButtons As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo) = m_Button.FindBy(m_ButtonInfo)

                If m_FoundButtons Is Nothing OrElse m_FoundButtons.Count <= 0 Then
                    With m_ButtonInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                        .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                        .Prompt = "Visualizar Retención"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Executable
                        .Description = "Mediante esta opción usted podrá visualizar las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS VERRETENCION &NUM_DOC"
                        .OptionTypeId = 0
                        .Order = 1
                        .ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Option
                    End With

                    m_IconPath = GetResourceIcon_Path("BtnVerRPT")
                    If Not String.IsNullOrEmpty(m_IconPath) AndAlso File.Exists(m_IconPath) Then
                        m_ButtonInfo.IconPath = m_IconPath
                    End If

                    ButonId = m_Button.Save(m_ButtonInfo)
                    m_Button.UploadIconImageFile(ButonId, m_IconPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If

                ' A fresh Info object for each button keeps values set for the previous button,
                ' such as Description, ExeParameters and IconPath, out of the next search pattern.
                m_ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
                With m_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                    .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                    .Prompt = "Ver XML"
                End With
                m_FoundButtons = m_Button.FindBy(m_ButtonInfo)

                If m_FoundButtons Is Nothing OrElse m_FoundButtons.Count <= 0 Then
                    With m_ButtonInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                        .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                        .Prompt = "Ver XML"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Executable
                        .Description = "Mediante esta opción usted podrá visualizar el XML de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS VERXMLRETENCION &NUM_DOC"
                        .OptionTypeId = 0
                        .Order = 1
                        .ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Option
                    End With

                    m_IconPath = GetResourceIcon_Path("BtnVerXML")
                    If Not String.IsNullOrEmpty(m_IconPath) AndAlso File.Exists(m_IconPath) Then
                        m_ButtonInfo.IconPath = m_IconPath
                    End If

                    ButonId = m_Button.Save(m_ButtonInfo)
                    m_Button.UploadIconImageFile(ButonId, m_IconPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If

                m_ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
                With m_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                    .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                    .Prompt = "Cancelar"
                End With
                m_FoundButtons = m_Button.FindBy(m_ButtonInfo)

                If m_FoundButtons Is Nothing OrElse m_FoundButtons.Count <= 0 Then
                    With m_ButtonInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                        .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                        .Prompt = "Cancelar"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Executable
                        .Description = "Mediante esta opción podrá cancelar una retención emitida."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS CANCELARETENCION &NUM_DOC"
                        .OptionTypeId = 0
                        ' Order puts Cancelar after the two viewing buttons (both 1) and before
                        ' the two exports (3 and 4).
                        .Order = 2
                        .ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Option
                    End With


                    m_IconPath = GetResourceIcon_Path("BtnCancelRet")
                    If Not String.IsNullOrEmpty(m_IconPath) AndAlso File.Exists(m_IconPath) Then
                        m_ButtonInfo.IconPath = m_IconPath
                    End If

                    ButonId = m_Button.Save(m_ButtonInfo)
                    m_Button.UploadIconImageFile(ButonId, m_IconPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If

                m_ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
                With m_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                    .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                    .Prompt = "Exportar XML"
                End With
                m_FoundButtons = m_Button.FindBy(m_ButtonInfo)

                If m_FoundButtons Is Nothing OrElse m_FoundButtons.Count <= 0 Then
                    With m_ButtonInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                        .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                        .Prompt = "Exportar XML"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Executable
                        .Description = "Mediante esta opción usted podrá exportar el XML de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS EXPORTARXMLRETENCION &NUM_DOC"
                        .OptionTypeId = 0
                        .Order = 3
                        .ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Option
                    End With

                    m_IconPath = GetResourceIcon_Path("BtnExpXML")
                    If Not String.IsNullOrEmpty(m_IconPath) AndAlso File.Exists(m_IconPath) Then
                        m_ButtonInfo.IconPath = m_IconPath
                    End If

                    ButonId = m_Button.Save(m_ButtonInfo)
                    m_Button.UploadIconImageFile(ButonId, m_IconPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If

                m_ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
                With m_ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                    .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                    .Prompt = "Exportar PDF"
                End With
                m_FoundButtons = m_Button.FindBy(m_ButtonInfo)

                If m_FoundButtons Is Nothing OrElse m_FoundButtons.Count <= 0 Then
                    With m_ButtonInfo
                        .IdConfiguracion = IntegradorId
                        .ProgramName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.DocumentBooks.ToString
                        .ProgramSectionName = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Subsets.ToString
                        .Prompt = "Exportar PDF"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Executable
                        .Description = "Mediante esta opción usted podrá exportar el PDF de las retenciones generadas."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS EXPORTARPDFRETENCION &NUM_DOC"
                        .OptionTypeId = 0
                        .Order = 4
                        .ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Option
                    End With

                    m_IconPath = GetResourceIcon_Path("BtnExpPDF")
                    If Not String.IsNullOrEmpty(m_IconPath) AndAlso File.Exists(m_IconPath) Then
                        m_ButtonInfo.IconPath = m_IconPath
                    End If

                    ButonId = m_Button.Save(m_ButtonInfo)
                    m_Button.UploadIconImageFile(ButonId, m_IconPath, PROCNASA.GLOBAL.gUsuario.Iniciales)
                End If
            End If

            Return True
        End Function

        Public Sub AlterREtencionesTable()
            Dim m_RetencionDAL As New DataLayer.CLS_Retencion_DAL()

            m_RetencionDAL.AlterRetencionesTable()
        End Sub

        ''' <summary>
        ''' Writes the embedded bitmap for a button key to StartupPath\CXCTmp and returns that path.
        ''' The file name carries a timestamp to the second, so each call writes a new file, and
        ''' nothing here removes it. Two calls for the same key within one second share a path. An
        ''' unknown key returns an empty string, which callers treat as "no icon".
        ''' </summary>
        Private Function GetResourceIcon_Path(ByVal btnIcon As String) As String
            Try
                ' The icon folder is under the application folder, not TempPath, and it is created
                ' on first use.
                Dim m_OutPutPath As String = IO.Path.Combine(Application.StartupPath, "CXCTmp")
                ' For BtnVerXML, the name is BtnVerXML_ followed by fourteen digits running from
                ' year down to second, then .PNG.
                Dim m_FileName As String = String.Format("{0}_{1}.PNG", btnIcon, Format(Now, "yyyyMMddHHmmss"))
                Dim m_File As String = IO.Path.Combine(m_OutPutPath, m_FileName)
                If Not IO.Directory.Exists(m_OutPutPath) Then
                    IO.Directory.CreateDirectory(m_OutPutPath)
                End If

                Dim m_Bitmap As System.Drawing.Bitmap = Nothing
                Select Case btnIcon
                    Case "BtnTimbRet"
                        m_Bitmap = My.Resources.Documents_Check
                    Case "BtnVerXML"
                        m_Bitmap = My.Resources.XML_Data_2
                    Case "BtnCancelRet"
                        m_Bitmap = My.Resources.Documents_Delete
                    Case "BtnExpXML"
                        m_Bitmap = My.Resources.ExportXML
                    Case "BtnExpPDF"
                        m_Bitmap = My.Resources.PDF
                    Case "BtnVerRPT"
                        m_Bitmap = My.Resources.Documents_Search
                    Case Else
                        ' Returning here also avoids calling Save on a bitmap that was never
                        ' assigned.
                        Return ""
                End Select

                m_Bitmap.Save(m_File)
                Return m_File
            Catch ex As Exception
                Throw ex
            End Try

        End Function


#End Region
#End Region

#Region " Our RPT "

        ''' <summary>
        ''' Registers the RetencionEmitida report, which runs SP_Fctrk_Retencion, with its Crystal
        ''' Reports file attached. The stored procedure script runs on every call, before the report
        ''' lookup. If a report with that name exists, its Id is returned unchanged; the SQL and
        ''' attachment are written only when the report is created.
        ''' </summary>
        Public Function SaveReportRetencion() As Integer
            Try
                Dim m_ReportId As Integer = 0

                Dim m_exportDAL As New DataLayer.CLS_Retencion_DAL
                ' The procedure script runs through a DAL created here. A failure in the script
                ' stops the method before the report is looked up.
                m_exportDAL.ExecuteScript_SP_Retencion()

                ' The result is EXEC SP_Fctrk_Retencion @DOC; @DOC must match the FilterName of
                ' the question below.
                Dim m_SQL_Statement As String = String.Format("EXEC {0} {1}", "SP_Fctrk_Retencion", "@DOC")

                Dim m_ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim m_ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = m_ReportBAL.GetReport("RetencionEmitida")
                If m_ReportInfo Is Nothing OrElse m_ReportInfo.Id <= 0 Then
                    m_ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()
                    With m_ReportInfo
                        .Name = "RetencionEmitida"
                        .Description = "Reporte de Retención Emitida"
                        .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Table
                        .SQLStatement = m_SQL_Statement
                        Dim m_ReportQuestionCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                        With m_ReportQuestionCollection
                            Dim m_ReportQuestionInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                            With m_ReportQuestionInfo
                                .FilterName = "@DOC"
                                .FilterPrompt = "Número de Retención"
                                .FieldType = "NUMERO"
                                .CompareOperator = "="

                            End With
                            m_ReportQuestionCollection.Add(m_ReportQuestionInfo)
                        End With
                        m_ReportId = m_ReportBAL.Save(m_ReportInfo, m_ReportQuestionCollection)

                        ' The Id set on the info by Save takes precedence over Save's return
                        ' value.
                        If .Id > 0 Then
                            m_ReportId = .Id
                        Else
                            m_ReportId = m_ReportId
                        End If
                    End With

                    ' The attachment is keyed by dbCONF_REPORTES and the report Id, so it can only
                    ' be saved after the report.
                    Dim bytereport() As Byte = My.Resources.Rpt_Fctrk_Retencion
                    Dim m_FileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim m_FileAttach As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With
                    {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = m_ReportId,
                        .AttachDate = Now,
                        .FileName = "Rpt_Fctrk_Retencion.rpt",
                        .FileData = bytereport
                    }
                    m_FileBAL.Save(m_FileAttach)
                Else
                    m_ReportId = m_ReportInfo.Id
                End If

                Return m_ReportId

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Registers a report under the same name, RetencionEmitida, as SaveReportRetencion, but
        ''' with the SQL from getRetencionEmitidaScript and a different report file. Whichever of
        ''' the two methods runs first defines the report. The other then only returns that report's
        ''' Id and changes nothing.
        ''' </summary>
        Public Function SaveRetencionEmitidaReport() As Integer
            Try
                Dim m_ReportId As Integer = 0


                ' The SQL text is fetched with this instance's ConnectionString, so that has to be
                ' set first. Unlike SaveReportRetencion, no procedure script is executed here.
                Dim m_SQL_Statement As String = DataLayer.CLS_Retencion_DAL.getRetencionEmitidaScript(ConnectionString)

                Dim m_ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                Dim m_ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = m_ReportBAL.GetReport("RetencionEmitida")
                If m_ReportInfo Is Nothing OrElse m_ReportInfo.Id <= 0 Then
                    m_ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo()
                    With m_ReportInfo
                        .Name = "RetencionEmitida"
                        .Description = "Reporte de Retencion Emitida"
                        .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Table
                        .SQLStatement = m_SQL_Statement
                        Dim m_ReportQuestionCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                        With m_ReportQuestionCollection
                            Dim m_ReportQuestionInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                            With m_ReportQuestionInfo
                                .FilterName = "@DOC"
                                .FilterPrompt = "Número de Retención"
                                .FieldType = "NUMERO"
                                .CompareOperator = "="

                            End With
                            m_ReportQuestionCollection.Add(m_ReportQuestionInfo)
                        End With
                        m_ReportId = m_ReportBAL.Save(m_ReportInfo, m_ReportQuestionCollection)

                        If .Id > 0 Then
                            m_ReportId = .Id
                        Else
                            m_ReportId = m_ReportId
                        End If
                    End With

                    Dim bytereport() As Byte = My.Resources.Retencion_Comprobante_a
                    Dim m_FileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    Dim m_FileAttach As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With
                    {
                        .ProgramSec = "dbCONF_REPORTES",
                        .IdSec = m_ReportId,
                        .AttachDate = Now,
                        .FileName = "Retencion_Comprobante.rpt",
                        .FileData = bytereport
                    }
                    m_FileBAL.Save(m_FileAttach)
                Else
                    m_ReportId = m_ReportInfo.Id
                End If

                Return m_ReportId
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region " Exportar a XML "

        ''' <summary>
        ''' Returns Nothing when the record has no stored XML, including when the folio does not
        ''' exist.
        ''' </summary>
        Public Function GetComprobanteXML(ByVal folio As Integer) As CLS_ComprobanteInfo
            ' Loads the full record, including every complement book, although only the XML is
            ' used.
            Dim retencion As CFDLib.Entities.Retenciones.RetencionesEntity = GetRetencion(folio)
            Dim comprobante As CLS_ComprobanteInfo = Nothing
            If Not String.IsNullOrEmpty(retencion.Retenciones.XML) Then
                comprobante = New CLS_ComprobanteInfo
                ' The returned info carries only CFDXML; every other field keeps its default.
                comprobante.CFDXML = retencion.Retenciones.XML
            End If
            Return comprobante
        End Function

        ''' <summary>
        ''' Writes the stored XML to folder as Retencion plus serie plus folio. Serie "A" with folio
        ''' 15 gives RetencionA15.xml; an empty serie gives Retencion15.xml. An existing file with
        ''' that name is overwritten.
        ''' </summary>
        Public Sub ExportToXML(ByVal folio As Integer, ByVal folder As String)
            Dim retencion As CFDLib.Entities.Retenciones.RetencionesEntity = GetRetencion(folio)
            Dim doc As New Xml.XmlDocument
            ' LoadXml throws when the record has no XML, since GetRetencion returns an empty
            ' string then. The document is parsed without PreserveWhitespace, so the saved file
            ' can differ in whitespace from the stored text.
            doc.LoadXml(retencion.Retenciones.XML)


            ' The folio in the name is the argument, the record's Num_doc, not the FolioInt stored
            ' on the record.
            Dim filename As String = String.Format("Retencion{0}{1}{2}", retencion.Retenciones.Serie, folio, ".xml")

            Dim fileNamePath As String = IO.Path.Combine(folder, filename)

            ' XmlDocument.Save does not create folders, so folder has to exist already or the save
            ' fails.
            doc.Save(fileNamePath)

        End Sub

#End Region

#Region " Definir el Template "
        ''' <summary>
        ''' Field definitions for the capture book. FieldName values are the column names used by
        ''' GetRetencion, the filters, GetOrCreateView and VerifyHelpInFields. Renaming one here
        ''' breaks those lookups.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim col As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection


            Dim TableIdentification As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book

            Dim idClientes As Integer = bookBAL.GetBookId("eTipoRetencion")

            ' Each field is a new CLS_Template_Fields added to col. TabIndex mostly steps by 4, so
            ' serie at 0 comes first, CveRet at 4 next, and the hidden status fields follow from
            ' 68 on.
            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 36
                .Coord_Y = 55
                .Description = "Clave"
                .FieldName = "CveRet"
                .FieldType = "TEXTO"
                ' The F4 help comes from the help list that VerifyHelpInFields attaches to CveRet.
                .Documentation = "Atributo requerido para expresar la clave de la retención e información de pagos de acuerdo al catálogo por el SAT. Presione la tecla F4 para mostrar ayuda"
                .Hide = False
                .Length = 50
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                .Width = 112
                ' CveRet is marked as key here, and VerifyHelpInFields sets isKeyField True again
                ' when it binds the field.
                .isKeyField = True
            End With


            col.Add(TableIdentification)

            '********  CveDescript ******************************************************
            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 320
                .Coord_Y = 55
                .Description = "Descripcion de la Retención"
                .FieldName = "CveDescript"
                .FieldType = "TEXTO"
                .Documentation = "Atributo para visualizar la descripcion de la clave de una retención"
                .Hide = False
                ' Read-only because the value comes from the binding on CveRet set up in
                ' VerifyHelpInFields.
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 8
                .Length = 200
                .Width = 412

            End With

            col.Add(TableIdentification)
            '*******************************************************************

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 36
                .Coord_Y = 84
                .Description = "Descripción"
                .FieldName = "Descr"
                .FieldType = "TEXTO"
                .Documentation = "Atributo opcional que expresa la descripción de la retención e información de pagos en caso de que se haya elegido el valor para 'Otro tipo de Retenciones'"
                .Hide = False
                .Length = 100
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                .Width = 400

            End With

            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 36
                .Coord_Y = 106
                .Description = "CURP Emisor"
                .FieldName = "CURPE"
                .FieldType = "TEXTO"
                .Documentation = "Atributo opcional para la Clave Única del Registro Poblacional del contribuyente emisor del documento de Retención e Información de Pagos."
                .Hide = False
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 16
                .Width = 400

            End With

            col.Add(TableIdentification)

            'Agregar los campos de la sección de receptor.


            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 765
                .Coord_Y = 83
                .Description = "Nacionalidad Receptor"
                .FieldName = "NacionalidadRec"
                .FieldType = "TEXTO"
                .Documentation = "Atributo requerido para expresar la nacionalidad del receptor del documento. Los únicos valores permitidos son 'Nacional' y 'Extranjero'"
                .Hide = False
                .Length = 112
                .Read_Only = False
                .isMandatory = True
                .SectionType = "E"
                .TabIndex = 48
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 774
                .Coord_Y = 111
                .Description = "RFC Receptor"
                .FieldName = "RFCReceptor"
                .FieldType = "TEXTO"
                .Documentation = "Atributo requerido para la clave del Registro Federal de Contribuyentes correspondiente al contribuyente receptor del documento en caso de ser 'Nacional'."
                .Hide = False
                ' GetRetencion reads RFCReceptor only when building the domestic receiver, so a
                ' foreign record may leave it empty.
                .isMandatory = False
                .Length = 100
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 52
                .Width = 212

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 765
                .Coord_Y = 134
                .Description = "Razón Social Receptor"
                .FieldName = "RaznSocialRecep"
                .FieldType = "TEXTO"
                .Documentation = "Atributo opcional para el nombre, denominación o razón social del contribuyente receptor del documento."
                .Hide = False
                .Length = 100
                .Read_Only = False
                ' Both receiver nodes built by GetRetencion take their NomDenRazSocR from this one
                ' column.
                .isMandatory = True
                .SectionType = "E"
                .TabIndex = 56
                .Width = 300

            End With
            col.Add(TableIdentification)
            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 774
                .Coord_Y = 156
                .Description = "CURP Receptor"
                .FieldName = "CurpReceptor"
                .FieldType = "TEXTO"
                .Documentation = "Atributo opcional para la Clave Única del Registro Poblacional del contribuyente receptor del documento en cao de que éste sea 'Nacional'."
                .Hide = False
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 60
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 714
                .Coord_Y = 187
                .Description = "Registro de identificación fiscal"
                ' GetRetencion reads this column only for the foreign receiver, as NumRegIdTrib.
                .FieldName = "Registrodeident"
                .FieldType = "TEXTO"
                .Documentation = "Atributo opcional para expresar el número de registro de identificación fiscal del receptor del documento cuando sea residente en el extranjero."
                .Hide = False
                .Length = 20
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 64
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 714
                .Coord_Y = 210
                .Description = "eMail Receptor"
                .FieldName = "email"
                .FieldType = "TEXTO"
                .Documentation = "Atributo opcional para expresar el correo electrónico del receptor del documento cuando sea residente en el extranjero."
                .Hide = False
                .Length = 100
                ' GetRetencion copies this column into Receptor.eMail for both domestic and
                ' foreign receivers.
                .IsEmail = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 65
                .Width = 212

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 30
                .Coord_Y = 128
                .Description = "Mes Inicial"
                .FieldName = "Mesinicial"
                .FieldType = "NUMERO"
                .Documentation = "Atributo requerido para la expresión del mes inicial del periodo de la Retención e Información de Pagos."
                .Hide = False
                .Length = 50
                ' Letters A to G label the numeric fields: the three period fields are A to C, and
                ' the four totals are D to G.
                .Letter = "A"
                .Read_Only = False
                .isMandatory = True
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
                ' The rule strings bound the period: Mesinicial above 0, MesFinal below 13,
                ' Ejercicio above 2003.
                .Validation = ">0^"

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 30
                .Coord_Y = 150
                .Description = "Mes Final"
                .FieldName = "MesFinal"
                .FieldType = "NUMERO"
                .Documentation = "Atributo requerido para la expresión del mes final del periodo de la Retención e Información de Pagos."
                .Hide = False
                .Length = 24
                .isMandatory = True
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                .Width = 112
                .Validation = "<13^"

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 30
                .Coord_Y = 176
                .Description = "Ejercicio"
                .FieldName = "Ejercicio"
                .FieldType = "NUMERO"
                .Documentation = "Atributo requerido para la expresión del ejercicio fiscal (año)."
                .Hide = False
                .isMandatory = True
                .Length = 50
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 28
                .Width = 112
                .Validation = ">2003^"

            End With
            col.Add(TableIdentification)


            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 416
                .Coord_Y = 128
                .Description = "Monto Total Operación"
                .FieldName = "Montototal"
                .FieldType = "NUMERO"
                .Documentation = "Atributo requerido para expresar el total del monto de la operación que se relaciona en el comprobante."
                .Hide = False
                .Length = 50
                .Letter = "D"
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 32
                .Width = 112
                ' c2 is the .NET currency format with two decimals; 1234.5 shows as 1,234.50 with
                ' the current culture's currency symbol and separators.
                .DisplayFormat = "c2"

            End With
            col.Add(TableIdentification)

            ':: Montogravado

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 416
                .Coord_Y = 150
                .Description = "Monto Total Gravado"
                .FieldName = "Montogravado"
                .FieldType = "NUMERO"
                .Documentation = "Atributo requerido para expresar el total del monto gravado de la operación que se relaciona en el comprobante."
                .Hide = False
                .Length = 50
                .isMandatory = True
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 36
                .Width = 112
                .DisplayFormat = "c2"


            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 416
                .Coord_Y = 176
                .Description = "Monto Total Exento"
                .FieldName = "Montoexento"
                .FieldType = "NUMERO"
                .Documentation = "Atributo requerido para expresar el total del monto exento de la operación que se relaciona en el comprobante."
                .Hide = False
                .Length = 50
                .Letter = "F"
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 112
                .DisplayFormat = "c2"


            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 416
                .Coord_Y = 198
                .Description = "Monto Total Retenido"
                .FieldName = "Montototalreten"
                .FieldType = "NUMERO"
                .Documentation = "Atributo requerido para expresar el monto total de las retenciones. Sumatoria de los montos de retención del nodo ImpRetenidos."
                .Hide = False
                .Length = 50
                .Letter = "G"
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 44
                .Width = 112
                .DisplayFormat = "c2"

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' Fields at X 1000 are hidden. They hold stamping and cancellation data rather than
            ' user input.
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 5
                .Description = "Fecha de timbrado"
                .FieldName = "FechaTimb"
                ' GetRetencion does not read FechaTimb back; FechaTimbrado is set on the entity
                ' only by stamping.
                .FieldType = "FECHA"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 68
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 25
                .Description = "UUID"
                .FieldName = "uuid"
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 72
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 45
                .Description = "IsGenerated"
                .FieldName = "isGenerated"
                ' isGenerated and isCancelled are SINO fields; both filters treat a null value as
                ' 0.
                .FieldType = "SINO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 76
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 65
                .Description = "IsCancelled"
                .FieldName = "isCancelled"
                .FieldType = "SINO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 80
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 85
                .Description = "CancelledOn"
                ' GetRetencion does not read cancelledOn back, so CancelledOn on a loaded entity
                ' is set only by CancelarRetencion.
                .FieldName = "cancelledOn"
                .FieldType = "FECHA"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 84
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 36
                .Coord_Y = 25
                .Description = "Serie"
                ' TabIndex 0 makes serie the first field in tab order, and with Folio hidden it is
                ' the only numbering field the user sees.
                .FieldName = "serie"
                .FieldType = "TEXTO"
                .Hide = False
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 0
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 125
                .Description = "folio"
                .FieldName = "Folio"
                ' Records are located by Num_doc everywhere in this class; Folio holds the
                ' numbering value that GetRetencion passes on as FolioInt.
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 88
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 145
                .Description = "xml"
                .FieldName = "xml"
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 92
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 165
                .Description = "Certificado"
                .FieldName = "Cert"
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 96
                .Width = 112

            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 165
                .Description = "Num Certificado"
                .FieldName = "NumCert"
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 100
                .Width = 112
            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 185
                .Description = "sello"
                .FieldName = "Sello"
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 104
                .Width = 112
            End With
            col.Add(TableIdentification)

            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 205
                .Description = "selloSAT"
                .FieldName = "SelloSAT"
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 100
                .TabIndex = 108
                .Width = 112
            End With
            col.Add(TableIdentification)


            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 225
                .Description = "CertificadoSAT"
                .FieldName = "CertSAT"
                .FieldType = "TEXTO"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .Length = 30
                .TabIndex = 112
                .Width = 112
            End With
            col.Add(TableIdentification)
            TableIdentification = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With TableIdentification
                .Coord_X = 1000
                .Coord_Y = 145
                .Description = "FechaExp"
                ' Hidden on the capture form, but shown in RetencionGeneradaView and used by both
                ' date questions of the emitted-records filter.
                .FieldName = "FechaExp"
                .FieldType = "FECHA"
                .Hide = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 116
                .Width = 112

            End With
            col.Add(TableIdentification)
            Return col

        End Function

#End Region

        ''' <summary>
        ''' Describes the withholding book for creation. Folios start at 1, the header table and the
        ''' book name are both m_BookName, and the template version comes from m_Version. Errors are
        ''' rewrapped with the method name and keep the original as InnerException.
        ''' </summary>
        Public Function GetBookStructure(ByVal assamblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim m_BookstructureInfo As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
            Try
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo


                With BookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' PROCNASA.GLOBAL.gUsuario has to be set before this runs, since its Login is
                    ' read here.
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Description = "Retenciones"
                    .HeaderTableName = m_BookName
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Producccion
                    .Name = m_BookName
                End With

                Dim m_Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With m_Template
                    .Description = m_BookName
                    ' A new field collection is built on each call, so every structure gets its
                    ' own field objects.
                    .Fields = GetTemplateFieldCollection()
                    .Version = m_Version

                End With
                m_BookstructureInfo = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(assamblyName, BookInfo, "Tabla maestra de Retenciones", m_Template)


            Catch ex As Exception
                Dim m_Message As String = String.Format("GetBookStructure: {0}", ex.Message)
                Throw New Exception(m_Message, ex)
            Finally

            End Try
            ' On success this is always a new structure; any failure throws instead, so Nothing is
            ' never returned.
            Return m_BookstructureInfo
        End Function

    End Class
End Namespace
