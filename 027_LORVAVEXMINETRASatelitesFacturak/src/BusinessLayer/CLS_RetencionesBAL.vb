' Issues, reads, cancels and sets up withholding (retención) documents kept in the eBook book
' named by m_bookName. CreateCfdWithLorvavexLibrary2 gathers company, certificate, series and PAC
' settings, signs the XML through RetencionHandler, has the PAC selected in the shared
' gGeneralConfig stamp it, and commits one SQL transaction. GetRetencion rebuilds the entity from
' the header book and every complement detail book, and the XML retrieval and export methods read
' through it. The GetOrCreate methods and the button methods register views, filters, subsets, an
' integrador with one tab per detail book, and action buttons; each searches first and saves only
' what is missing.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports CFDLib.Bussines
Imports CFDLib.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
Public Class CLS_RetencionesBAL
    ''' <summary>
    ''' Base folder for temporary work, defaulting to the application startup folder.
    ''' CreateCfdWithLorvavexLibrary2 passes it to CLS_CertificadoBAL and appends \TempFiles to it
    ''' for the signing step. Changing it through TempPath before that call therefore moves both the
    ''' certificate work and the signer's temporary folder.
    ''' </summary>
    Private m_TempPath As String = Application.StartupPath
    ''' <summary>
    ''' Book name reused as the book name, the template name and the header-table name.
    ''' GetRetencion, GetOrCreateView, both filter methods, the subsets, the integrador and
    ''' GetBookStructure all look up or create records under this text, so it must match the name
    ''' under which the book was registered.
    ''' </summary>
    Private m_bookName As String = "RetencionGeneradaView"
    ''' <summary>
    ''' Template version that GetBookStructure stamps onto the template it builds for the book.
    ''' </summary>
    Private m_Version As String = "eTemplateretencion30"
    ''' <summary>
    ''' One DAL instance held for the object's lifetime. The ConnectionString property reads and
    ''' writes through to it, and CancelarRetencion uses it to persist the cancelled status. Most
    ''' other methods create their own DAL or BAL objects instead of using this one.
    ''' </summary>
    Private m_dalRetencion As New CLS_Retencion_DAL
    Public Const m_ViewName As String = "RetencionGeneradaView"
    ''' <summary>
    ''' Clave that GetOrCreateDefaultIntegrador searches by and also writes onto a newly created
    ''' integrador, so a later call finds the record that the first call saved.
    ''' </summary>
    Public Const m_DefaultIntegradorCode As String = "eIntegradorRetenciones"
    ''' <summary>
    ''' Code that GetOrCreateDefaultSubset searches by and writes onto the subset it creates, so
    ''' repeated calls return the same subset once it exists.
    ''' </summary>
    Public Const m_DefaultSubsetCode As String = "eSubconjuntoretenciones"
    Private m_ViewDescription As String

#Region "Properties"

    ''' <summary>
    ''' Exposes m_TempPath. Set it before CreateCfdWithLorvavexLibrary2, because the certificate BAL
    ''' and the signing temporary folder both read it at call time.
    ''' </summary>
    Public Property TempPath As String
        Get
            Return m_TempPath
        End Get
        Set(value As String)
            m_TempPath = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the connection string on m_dalRetencion rather than in a field of this class. Every
    ''' BAL built inside CreateCfdWithLorvavexLibrary2 receives this value, so it must be set before
    ''' that call or those objects start without a connection string.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_dalRetencion.ConnectionString
        End Get
        Set(ByVal value As String)
            m_dalRetencion.ConnectionString = value
        End Set
    End Property

#End Region

#Region "Create"

    ''' <summary>
    ''' Short form for ordinary issuing. It passes no addenda, disables the invoice-control insert,
    ''' and asks for an existing comprobante to be returned rather than rejected. The verification
    ''' flag it passes is recomputed inside the full overload, so the True given here has no effect
    ''' on the outcome.
    ''' </summary>
    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CFDLib.Entities.Retenciones.RetencionesEntity, ByVal SaveComprobante As Boolean) As CLS_ComprobanteInfo
        Return CreateCfdWithLorvavexLibrary2(OperacionInfo, Nothing, SaveComprobante, True, False, True)
    End Function

    ''' <summary>
    ''' Issues one retención. It loads configuration, company, the active certificate and the series
    ''' and folio, optionally inserts an invoice-control entry, signs the XML, sends it to the PAC
    ''' chosen by gGeneralConfig.PSECFDI, and copies the stamp into OperacionInfo.Retenciones. The
    ''' series read, the folio-control read and the invoice-control insert share one SqlCmd
    ''' transaction. That transaction is committed only when SaveComprobante is True; it is rolled
    ''' back when SaveComprobante is False or on an exception. Failures surface as a new Exception
    ''' built from mgErrorReadingXML. The method returns Nothing when the record is skipped or
    ''' stamping yields nothing.
    ''' </summary>
    Public Function CreateCfdWithLorvavexLibrary2(ByVal OperacionInfo As CFDLib.Entities.Retenciones.RetencionesEntity, _
                                              ByVal AddendaInfo As CLS_AddendaInfo, _
                                              ByVal SaveComprobante As Boolean, _
                                              ByVal VerifyExistingComprobante As Boolean, _
                                              ByVal UserInvoiceControl As Boolean, _
                                              ByVal RegresarComprobanteExistente As Boolean) As CLS_ComprobanteInfo

        Dim ComprobanteBAL As CLS_ComprobanteBAL
        Dim ComprobanteInfo As CLS_ComprobanteInfo
        Dim CFDInfo As CfdEntity
        Dim configuracion As CFDLib.Entities.ConfiguracionEntity
        Dim SerieInfo As CLS_SerieInfo
        Dim CertificadoInfo As CLS_CertificadoInfo
        Dim FoliosInfo As CFDLib.Entities.FoliosEntity
        Dim SqlCmd As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction
        Dim CfgCFD33 As Object
        Dim FoliosControlInfo As CLS_FoliosControlInfo
        ' Stays Nothing unless stamping succeeds. Any path that falls out of the inner block
        ' without a stamp therefore reaches the final Return and hands back Nothing.
        Dim Resultado As CLS_ComprobanteInfo = Nothing
        ' Assigned before the Try, so both catch blocks can test it for Nothing even when the
        ' failure happens before the transaction object is created.
        SqlCmd = Nothing
        Dim intSiguienteFolioSerie As Integer
        Try
            ComprobanteBAL = New CLS_ComprobanteBAL With {.ConnectionString = Me.ConnectionString}
            ComprobanteInfo = Nothing

            ' True for a record that is neither cancelled nor already stamped (its UUID is empty).
            ' Such a record skips the existing-document guard below. Every other record gets the
            ' guard regardless of the VerifyExistingComprobante argument, which the next line
            ' overwrites with the computed value.
            Dim Sobrecargado As Boolean = Not OperacionInfo.Retenciones.IsCancelled AndAlso String.IsNullOrEmpty(OperacionInfo.Retenciones.UUID)
            VerifyExistingComprobante = CBool(IIf(Sobrecargado, False, True))
            ' Worked cases: a stamped record with IsGenerated True returns Nothing without
            ' touching the database. A cancelled record with IsGenerated True also returns
            ' Nothing. A cancelled record with IsGenerated False continues and issues a new
            ' document. An unstamped, uncancelled record always continues, whatever its
            ' IsGenerated flag says.
            If VerifyExistingComprobante AndAlso OperacionInfo.Retenciones.IsGenerated Then
                Return Nothing
            End If

            If VerifyExistingComprobante AndAlso ComprobanteInfo IsNot Nothing AndAlso Not ComprobanteInfo.IsCancelled Then
                ComprobanteInfo.NumeroControl = String.Format("Por Reimprimir: {0}", ComprobanteInfo.NumeroControl)

                If Not RegresarComprobanteExistente Then
                    Throw New System.Exception(String.Format("Ya existe un comprobante válido con el número de folio interno {0} y {1}", ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber))
                Else
                    If VerifyExistingComprobante AndAlso ComprobanteInfo IsNot Nothing Then
                        Return ComprobanteInfo
                    End If
                End If
            End If

            Dim GeneralEstuderConfiguracion As CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
            ' The client configuration supplies the proxy settings used for the PAC call. It is
            ' also passed to the certificate-expiration notice and to the folio-count notices
            ' after saving.
            Dim EstuderConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = GeneralEstuderConfiguracion.GetConfig()

            'Obtener Configuracion
            If gGeneralConfig Is Nothing Then
                ' gGeneralConfig is a shared global loaded lazily here. Once any caller has set
                ' it, it is reused, so configuration changes saved later in the process are not
                ' picked up unless other code replaces the global.
                Dim GeneralDbconfig = New CLS_GeneralConfigBAL() With {.ConnectionString = ConnectionString}
                gGeneralConfig = GeneralDbconfig.LoadGeneralConfiguracion()
            End If

            'Obtener informacion de compañia
            Dim legalEntidadBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL() With {.ConnectionString = ConnectionString}
            ' The company record supplies the emisor RFC and business name that
            ' ComplementRetencion writes onto the document. Without it, issuing stops with
            ' mgErrorNotExistLegalEntidad before any transaction is opened.
            Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = legalEntidadBAL.GetCompaniaInfo()
            If CompaniaInfo Is Nothing Then Throw New System.Exception(ResStrRes.mgErrorNotExistLegalEntidad)

            'Obtener Certificado
            Dim CertificadoBAL As New CLS_CertificadoBAL With {.ConnectionString = ConnectionString, .TempPath = TempPath}
            ' The certificate must be active at the document's FechaExp, not at the current time,
            ' so a backdated document uses the certificate that was valid on its issue date. If
            ' none is active on that date, issuing stops before the transaction exists.
            CertificadoInfo = CertificadoBAL.GetCertificadoActivo(OperacionInfo.Retenciones.FechaExp)
            If CertificadoInfo Is Nothing Then Throw New System.Exception(ResStrRes.mgErrorNoCertificateActive)
            ' Restores the key file from the database. The returned value is kept on ResultKeyFile
            ' and later handed to GeneraFacturaEx as the key argument, so this must run before
            ' signing.
            CertificadoInfo.ResultKeyFile = CertificadoBAL.RestoreCertificadoFileFromDb(CertificadoInfo)
            CertificadoBAL.NotifyCertificateExpiration(CertificadoInfo, EstuderConfigurationInfo)

            ' Opens the transaction shared by the series read, the folio-control read and the
            ' invoice-control insert. From here on, every exit must commit or roll it back; the
            ' two catch blocks handle the failure paths.
            SqlCmd = New PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
            'Obtener Serie y folio
            Dim SerieBAL As New CLS_SerieBAL With {.ConnectionString = ConnectionString}

            ' Looks up the series and folio inside the shared transaction, using the record's
            ' Serie and FolioInt. The False argument is passed through to CLS_SerieBAL unchanged.
            ' A series that is not found throws mgCHK_ComprobantesNoserieFolio with the series
            ' name.
            SerieInfo = SerieBAL.GetSerieFolio(OperacionInfo.Retenciones.Serie, _
                                               OperacionInfo.Retenciones.FolioInt, _
                                               SqlCmd, _
                                               False)

            If SerieInfo Is Nothing Then Throw New System.Exception(String.Format(ResStrRes.mgCHK_ComprobantesNoserieFolio, OperacionInfo.Retenciones.Serie))

            Dim FoliosControlBAL = New CLS_FoliosControlBAL() With {.ConnectionString = ConnectionString}
            FoliosControlInfo = New CLS_FoliosControlInfo()
            ' Only CFD33 mode checks the purchased-folio pool here; other versions check the
            ' series range after FoliosInfo is built. Example: 100 folios bought and 100 consumed
            ' passes, while 101 consumed throws mgProcess_FoliosExcedidos. A missing folio-control
            ' record throws the same message.
            If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD33 Then
                FoliosControlInfo = FoliosControlBAL.GetFoliosControl(SqlCmd)
                If FoliosControlInfo Is Nothing OrElse FoliosControlInfo.FolioConsumidos > FoliosControlInfo.FoliosComprados Then
                    Throw New System.Exception(String.Format(ResStrRes.mgProcess_FoliosExcedidos, OperacionInfo.Retenciones.Serie))
                End If
            End If

            'Obtener el valor del folio interno
            If CDbl(OperacionInfo.Retenciones.FolioInt) > 0 Then
                ' A positive FolioInt on the record wins; for example "27" becomes folio 27. "0"
                ' falls back to SerieInfo.NextFolio. An empty or non-numeric FolioInt makes CDbl
                ' throw, and the outer catch wraps that error like any other failure.
                intSiguienteFolioSerie = CInt(OperacionInfo.Retenciones.FolioInt)
            Else
                intSiguienteFolioSerie = CInt(SerieInfo.NextFolio)
            End If

            'Insertar folio en control invoice
            Dim UserInvoiceControlBAL = New Interfaces.CLS_InvoiceControlBAL() With {.ConnectionString = ConnectionString}
            ' Invoice control is written only when UserInvoiceControl is True and the record is
            ' not cancelled. The two-argument overload passes False, so it never writes here. The
            ' insert runs inside the shared transaction and is undone by any rollback.
            If UserInvoiceControl And OperacionInfo.Retenciones.IsCancelled = False Then
                UserInvoiceControlBAL.Insert(SerieInfo.Serie, CStr(intSiguienteFolioSerie), SerieInfo.Rfc, SqlCmd)
            End If

            ' CantidadDecimalesEnCFD is narrowed to Int16 from the general configuration; a value
            ' outside the Int16 range makes CType throw. SellarComprobante is always True on this
            ' path, so the signer seals every document it builds here.
            configuracion = New CFDLib.Entities.ConfiguracionEntity With _
            {.CantidadDecimalesEnCFD = CType(gGeneralConfig.NoDecimalesCFD, Int16), _
             .HideExchangeRate = gGeneralConfig.HideExchangeRateXML, _
             .SellarComprobante = True, _
             .IdIntegrator = CStr(IIf(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador), _
                                         PROCNASA.Funciones.Decodifica_(gGeneralConfig.IdIntegrador)))}

            With configuracion
                ' Production mode decodes the stored PAC token, account, user and password with
                ' Funciones.Decodifica_. Any other mode decrypts fixed embedded strings with
                ' AES256_Decrypt instead, so test runs ignore whatever values are stored in the
                ' general configuration.
                .Konesh_token = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_token), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_TEST_TOKEN>"))
                .Konesh_cuenta = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_cuenta), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_TEST_ACCOUNT>"))
                .Konesh_usuario = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_usuario), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_TEST_USER>"))
                .Konesh_password = If(gGeneralConfig.CFDIEnProduccion, PROCNASA.Funciones.Decodifica_(gGeneralConfig.Konesh_password), PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_TEST_PASSWORD>"))

                'Agregar Información al proxy
                .IsProxy = EstuderConfigurationInfo.IsProxy
                ' Proxy details come from the client configuration. The port is passed through
                ' CStr because the configuration entity receives it as text.
                .ProxyServer = EstuderConfigurationInfo.ProxyServer
                .ProxyPort = CStr(EstuderConfigurationInfo.ProxyPort)
                .ProxyUser = EstuderConfigurationInfo.ProxyLogin
                .ProxyPassword = EstuderConfigurationInfo.ProxyPass
            End With

            'Recoger usuario y password para PAC
            If (gGeneralConfig.CFDIEnProduccion AndAlso gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible) Or _
                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.prodigia Or _
                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ProdigiaOAuth Then
                ' Reached when production is on with SolucionFactible, or for either Prodigia
                ' variant in any mode; test-mode SolucionFactible skips this block. A missing PAC
                ' configuration record throws instead of letting the call proceed with empty
                ' credentials.
                Dim PACConfigurationBAL As CLS_ConfiguracionPacBAL = New CLS_ConfiguracionPacBAL()
                Dim PACConfigurationInfo = PACConfigurationBAL.GetConfiguracionPAC()
                If PACConfigurationInfo IsNot Nothing Then
                    configuracion.UsuarioPAC = PACConfigurationInfo.Usuario
                    configuracion.PasswordPAC = PACConfigurationInfo.Password
                Else
                    Throw New System.Exception("No se encontro un usuario de acceso para la solucion factible")
                End If
            End If

            ' Copies the stored certificate into the library's entity. Only these six values reach
            ' the signer; the private key travels separately as keyFileFromDb.
            Dim CertificadoCFD = New CFDLib.Entities.CertificadoEntity With { _
                                                                    .Active = CertificadoInfo.Active, _
                                                                    .Data = CertificadoInfo.Data, _
                                                                    .SerialNumber = CertificadoInfo.SerialNumber, _
                                                                    .ValidFrom = CertificadoInfo.ValidFrom, _
                                                                    .ValidTo = CertificadoInfo.ValidTo, _
                                                                    .PrivateKeyLength = CertificadoInfo.PrivateKeyLength _
                                                                    }

            ' NextFolio takes the folio chosen above rather than SerieInfo.NextFolio, so an
            ' explicit FolioInt on the record is the number that ends up in the signed document.
            FoliosInfo = New CFDLib.Entities.FoliosEntity() With {
                                                           .ApprovalNumber = SerieInfo.ApprovalNumber,
                                                           .ApprovalYear = SerieInfo.ApprovalYear,
                                                           .FirstFolio = SerieInfo.FirstFolio,
                                                           .LastFolio = SerieInfo.LastFolio,
                                                           .NextFolio = intSiguienteFolioSerie,
                                                           .Rfc = SerieInfo.Rfc,
                                                           .SerialKey = SerieInfo.SerialKey,
                                                           .Serie = SerieInfo.Serie}

            ' Non-CFD33 mode enforces the series range. With LastFolio 500, NextFolio 500 passes
            ' and 501 throws mgProcess_FoliosExcedidos. FirstFolio is not compared here, so a
            ' folio below the range is not caught by this check.
            If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFD33 Then
                If FoliosInfo.NextFolio > FoliosInfo.LastFolio Then
                    Throw New System.Exception(String.Format(ResStrRes.mgProcess_FoliosExcedidos, SerieInfo.Serie))
                End If
            End If

            'Completa informacion para que se pueda generar el cfd
            OperacionInfo = ComplementRetencion(OperacionInfo, CompaniaInfo)

            ' ComplementRetencion has just replaced OperacionInfo with a new entity that reuses
            ' the caller's sub-objects, so the stamp values written below also reach the caller's
            ' objects. This inner Try rolls back and discards SqlCmd before rethrowing, which
            ' leaves the outer catch only the job of wrapping the message.
            Try

                Dim keyFileFromDb As String = CertificadoInfo.ResultKeyFile
                ' Temporary folder for the signing library, built as TempPath followed by
                ' \TempFiles. With the default TempPath it sits under the application startup
                ' folder.
                Dim temporaryFolder As String = String.Format("{0}\TempFiles", TempPath)
                CFDInfo = Nothing
                Dim retencionHandler As RetencionHandler = New RetencionHandler()
                ' Builds and seals the XML from the certificate, the folio data, the completed
                ' entity and the restored key. The result is the unstamped document that the PAC
                ' call below receives and replaces with its own return value.
                CFDInfo = retencionHandler.GeneraFacturaEx(CertificadoCFD, FoliosInfo, OperacionInfo, keyFileFromDb, temporaryFolder, configuracion)

                ' IIf evaluates both of its arguments, so both a CFD33 and a CFD3 object are
                ' constructed and one is kept. The variable is typed Object, so the PAC methods
                ' below are resolved by name at run time; a renamed library method fails only when
                ' that branch is actually reached.
                CfgCFD33 = IIf(gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFD33, New CFDLib.CFD33, New CFDLib.CFD3)

                ' Each branch sends the signed CFDInfo, the entity and the configuration to one
                ' PAC with the same argument list, including the license and project codes. A
                ' PSECFDI value not listed here leaves CFDInfo as GeneraFacturaEx returned it.
                Select Case gGeneralConfig.PSECFDI

                    Case CLS_GeneralConfigInfo.ePSECFDI.cfdiPAC 'ComercioDigital
                        CFDInfo = CfgCFD33.[ComercioDigitalTimbrarCFDI](OperacionInfo, CFDInfo, configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.[GLOBAL].CONFIG.LicenseCode, PROCNASA.[GLOBAL].CONFIG.ProjectCode)

                    Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                        CFDInfo = CfgCFD33.[SolucionFactibleTimbrarCFDI](OperacionInfo, CFDInfo, configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.[GLOBAL].CONFIG.LicenseCode, PROCNASA.[GLOBAL].CONFIG.ProjectCode)

                    Case CLS_GeneralConfigInfo.ePSECFDI.FinkokCFDI
                        CFDInfo = CfgCFD33.[FinkokTimbrarCFDI](OperacionInfo, CFDInfo, configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.[GLOBAL].CONFIG.LicenseCode, PROCNASA.[GLOBAL].CONFIG.ProjectCode)

                    Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                        CFDInfo = CfgCFD33.[InvoiceOneTimbrarCFDI](OperacionInfo, CFDInfo, configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.[GLOBAL].CONFIG.LicenseCode, PROCNASA.[GLOBAL].CONFIG.ProjectCode)

                    ' Both Prodigia variants use the same stamping call; the OAuth distinction
                    ' matters only for the credential lookup earlier in this method.
                    Case CLS_GeneralConfigInfo.ePSECFDI.prodigia, CLS_GeneralConfigInfo.ePSECFDI.ProdigiaOAuth
                        CFDInfo = CfgCFD33.[ProdigiaTimbrarCFDI](OperacionInfo, CFDInfo, configuracion, gGeneralConfig.UserName, gGeneralConfig.Password, gGeneralConfig.CFDIEnProduccion, PROCNASA.[GLOBAL].CONFIG.LicenseCode, PROCNASA.[GLOBAL].CONFIG.ProjectCode)
                End Select
                ' Copies the stamp into the record: XML, UUID, stamping date, SAT certificate
                ' number and SAT seal. It also overwrites Serie and FolioInt with the values
                ' carried by CFDInfo, and it clears IsCancelled, so a previously cancelled record
                ' becomes active again.
                If CFDInfo IsNot Nothing Then
                    OperacionInfo.Retenciones.XML = CFDInfo.CFDXML
                    OperacionInfo.Retenciones.IsCancelled = False
                    OperacionInfo.Retenciones.FechaTimbrado = CFDInfo.TimbreFiscalDigital.FechaTimbrado
                    OperacionInfo.Retenciones.UUID = CFDInfo.TimbreFiscalDigital.UUID
                    OperacionInfo.Retenciones.IsGenerated = True
                    OperacionInfo.Retenciones.Serie = CFDInfo.Serie
                    OperacionInfo.Retenciones.FolioInt = CStr(CFDInfo.Folio)
                    OperacionInfo.Retenciones.Cert = CertificadoCFD.Data
                    OperacionInfo.Retenciones.NumCert = CertificadoCFD.SerialNumber
                    OperacionInfo.Retenciones.CertificadoSAT = CFDInfo.TimbreFiscalDigital.noCertificadoSAT
                    OperacionInfo.Retenciones.SelloSAT = CFDInfo.TimbreFiscalDigital.selloSAT
                    ' Commit and dispose come first. The status update, QR code and folio
                    ' notification that follow use separate BAL objects that do not receive
                    ' SqlCmd, so a failure in them does not undo the committed series and
                    ' invoice-control work.
                    If SaveComprobante = True Then
                        SqlCmd.CommitTransaction()
                        SqlCmd.Dispose()

                        'Update con SP
                        'Cambiar status a generado
                        Dim RetencionDAL = New CLS_Retencion_DAL With {.ConnectionString = ConnectionString}
                        RetencionDAL.UpdateStatusGenerado(OperacionInfo.Retenciones)

                        Dim QRCodeBAL = New CLS_QRCodeBAL() With {.ConnectionString = ConnectionString}
                        QRCodeBAL.BuildAndInsertQRCode(OperacionInfo)

                        ' The notice mirrors the folio check made earlier: series-based for
                        ' non-CFD33 versions, purchased-pool based for CFD33.
                        If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFD33 Then
                            SerieBAL.NotifyCantidadFolios(intSiguienteFolioSerie, SerieInfo, EstuderConfigurationInfo)
                        Else
                            FoliosControlBAL.NotifyCantidadFolios(FoliosControlInfo, EstuderConfigurationInfo)
                        End If
                    Else
                        ' Without saving, the series read and any invoice-control insert are
                        ' rolled back, while the stamp values remain on OperacionInfo for the
                        ' caller to use.
                        SqlCmd.RollBackTransaction()
                        SqlCmd.Dispose()
                    End If

                    ' The returned object is a new, empty CLS_ComprobanteInfo. A non-Nothing
                    ' result signals that stamping succeeded; the stamp itself is read from
                    ' OperacionInfo.Retenciones.
                    Resultado = New CLS_ComprobanteInfo()
                    Return Resultado
                End If

            Catch ex As System.Exception
                ' Rollback failures are swallowed so that the original exception is the one
                ' rethrown. Setting SqlCmd to Nothing stops the outer catch from rolling back a
                ' second time.
                If SqlCmd IsNot Nothing AndAlso SqlCmd.Transaction IsNot Nothing Then
                    Try
                        SqlCmd.RollBackTransaction()
                        SqlCmd.Dispose()
                    Catch
                        'Intencionalmente se ignora la excepción
                    End Try
                    SqlCmd = Nothing
                End If
                Throw ex
            End Try

        Catch ex As Exception
            Try
                ' Handles failures raised after the transaction opened but outside the inner
                ' block, such as exceeded folios or a missing PAC user. A failure before the
                ' transaction existed, such as a missing certificate, finds SqlCmd still Nothing
                ' and skips the rollback.
                If SqlCmd IsNot Nothing AndAlso SqlCmd.Transaction IsNot Nothing Then
                    SqlCmd.RollBackTransaction()
                    SqlCmd.Dispose()
                End If
            Catch
                'Intencionalmente se ignora la excepción
            End Try
            ' Every failure leaves as a new Exception whose text is mgErrorReadingXML formatted
            ' with the original message and stack trace. The original exception is not attached as
            ' InnerException, so callers see only that text.
            Throw New Exception(String.Format(ResStrRes.mgErrorReadingXML, ex.Message, ex.StackTrace))
        End Try
        Return Resultado

    End Function

#End Region

    ''' <summary>
    ''' Rebuilds a RetencionesEntity for the book record whose Id equals folio. The header row fills
    ''' Retenciones, Emisor, Receptor, Periodo and Totales. Each detail book then adds withheld
    ''' taxes or complements, and every complement must pass its own inclusion test. If the header
    ''' has no rows, the Retenciones object is returned carrying only the current date and version
    ''' 3.0, and the other parts stay unset.
    ''' </summary>
    Public Function GetRetencion(ByVal folio As Integer) As CFDLib.Entities.Retenciones.RetencionesEntity
        Dim Retencion As New CFDLib.Entities.Retenciones.RetencionesEntity()
        Retencion.Retenciones = New CFDLib.Entities.Retenciones.BaseRetencionEntity
        ' Defaults are applied before the lookup, so even a missing record comes back with
        ' FechaExp set to now and Version set to 3.0.
        Retencion.Retenciones.FechaExp = DateTime.Now
        Retencion.Retenciones.Version = "3.0"
        ' The filter is built by formatting folio into "Id = {0}"; for example, folio 15 gives "Id
        ' = 15".
        Dim Ds As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(m_bookName, String.Format("Id = {0}", folio))
        If Ds.HeaderTable IsNot Nothing Then
            If Ds.HeaderTable.Rows.Count > 0 Then
                Retencion.Retenciones.Id = folio
                Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim MasterBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBAL.GetBook(m_bookName)
                ' BookId comes from the book definition, not from the row, so every record
                ' returned carries the same master book Id.
                Retencion.Retenciones.BookId = MasterBook.Id
                ' Each column read follows one rule. DBNull becomes a default (empty text, 0 or
                ' False), and anything else is converted with CStr, CBool, CInt or CDec. A stored
                ' value that cannot be converted throws out of this method.
                Retencion.Retenciones.CveRetenc = CStr(If(Ds.HeaderTable.Rows(0)("CveRetenc") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CveRetenc"), String.Empty))
                Retencion.Retenciones.DescRetenc = CStr(If(Ds.HeaderTable.Rows(0)("DescRetenc") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("DescRetenc"), String.Empty))
                Retencion.Retenciones.Serie = CStr(If(Ds.HeaderTable.Rows(0)("Serie") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Serie"), String.Empty))
                ' FolioInt falls back to the number 0, which CStr turns into "0".
                ' CreateCfdWithLorvavexLibrary2 treats that as a request to use the series' next
                ' folio.
                Retencion.Retenciones.FolioInt = CStr(If(Ds.HeaderTable.Rows(0)("FolioInt") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("FolioInt"), 0))
                Retencion.Retenciones.IsCancelled = CBool(IIf(Not (Ds.HeaderTable.Rows(0)("IsCancelled") Is DBNull.Value), Ds.HeaderTable.Rows(0)("IsCancelled"), 0))
                Retencion.Retenciones.IsGenerated = CBool(IIf(Not (Ds.HeaderTable.Rows(0)("IsGenerated") Is DBNull.Value), Ds.HeaderTable.Rows(0)("IsGenerated"), 0))
                Retencion.Retenciones.UUID = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("UUID") Is DBNull.Value), Ds.HeaderTable.Rows(0)("UUID"), String.Empty))
                Retencion.Retenciones.Cert = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("Cert") Is DBNull.Value), Ds.HeaderTable.Rows(0)("Cert"), String.Empty))
                Retencion.Retenciones.NumCert = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("NumCert") Is DBNull.Value), Ds.HeaderTable.Rows(0)("NumCert"), String.Empty))
                Retencion.Retenciones.Sello = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("Sello") Is DBNull.Value), Ds.HeaderTable.Rows(0)("Sello"), String.Empty))
                Retencion.Retenciones.XML = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("XML") Is DBNull.Value), Ds.HeaderTable.Rows(0)("XML"), String.Empty))
                Retencion.Retenciones.CertificadoSAT = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("CertificadoSAT") Is DBNull.Value), Ds.HeaderTable.Rows(0)("CertificadoSAT"), String.Empty))
                Retencion.Retenciones.SelloSAT = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("SelloSAT") Is DBNull.Value), Ds.HeaderTable.Rows(0)("SelloSAT"), String.Empty))
                Retencion.Retenciones.CveDescripción = CStr(IIf(Not (Ds.HeaderTable.Rows(0)("CveDescripción") Is DBNull.Value), Ds.HeaderTable.Rows(0)("CveDescripción"), String.Empty))

                Retencion.Emisor = New CFDLib.Entities.Retenciones.EmisorEntity
                Retencion.Emisor.CURPE = CStr(If(Ds.HeaderTable.Rows(0)("CURPE") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CURPE"), String.Empty))

                Retencion.Receptor = New CFDLib.Entities.Retenciones.ReceptorEntity
                With Retencion.Receptor
                    .Nacionalidad = CStr(If(Ds.HeaderTable.Rows(0)("Nacionalidad") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Nacionalidad"), String.Empty))
                    .eMail = CStr(If(Ds.HeaderTable.Rows(0)("eMail") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("eMail"), String.Empty))

                    ' The receptor type is chosen from Nacionalidad, trimmed and upper-cased. "
                    ' nacional " builds Nacional from CURPR, the name and RFCRecep. Any other
                    ' text, including empty, leaves Nacional as Nothing and builds Extranjero from
                    ' the name and NumRegIdTrib, so exactly one of the two is set.
                    .Nacional = If(String.Equals(.Nacionalidad.ToUpper().Trim(), "NACIONAL"), New CFDLib.Entities.Retenciones.RNacionalEntity With {
                                                            .CURPR = CStr(If(Ds.HeaderTable.Rows(0)("CURPR") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("CURPR"), String.Empty)),
                                                            .NomDenRazSocR = CStr(If(Ds.HeaderTable.Rows(0)("NomDenRazSocR") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("NomDenRazSocR"), String.Empty)),
                                                            .RFCRecep = CStr(If(Ds.HeaderTable.Rows(0)("RFCRecep") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("RFCRecep"), String.Empty))
                                                            }, Nothing)
                    .Extranjero = If(.Nacional Is Nothing, New CFDLib.Entities.Retenciones.RExtranjeroEntity With {
                                            .NomDenRazSocR = CStr(If(Ds.HeaderTable.Rows(0)("NomDenRazSocR") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("NomDenRazSocR"), String.Empty)),
                                            .NumRegIdTrib = CStr(If(Ds.HeaderTable.Rows(0)("NumRegIdTrib") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("NumRegIdTrib"), String.Empty))
                                        }, Nothing)
                End With

                Retencion.Periodo = New CFDLib.Entities.Retenciones.PeriodoEntity
                With Retencion.Periodo
                    ' Period values fall back to these defaults when the columns are DBNull.
                    ' Nothing here checks MesIni against MesFin or Ejerc against the issue date.
                    .Ejerc = CInt(If(Ds.HeaderTable.Rows(0)("Ejerc") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("Ejerc"), 2004))
                    .MesIni = CInt(If(Ds.HeaderTable.Rows(0)("MesIni") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MesIni"), 1))
                    .MesFin = CInt(If(Ds.HeaderTable.Rows(0)("MesFin") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MesFin"), 1))
                End With

                Retencion.Totales = New CFDLib.Entities.Retenciones.TotalesEntity
                With Retencion.Totales
                    ' Totals default to 0 when empty, unlike the complement amounts further down,
                    ' which use Decimal.MinValue to mark a value that is absent.
                    .MontoTotExent = CDec(If(Ds.HeaderTable.Rows(0)("MontoTotExent") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MontoTotExent"), 0))
                    .MontoTotGrav = CDec(If(Ds.HeaderTable.Rows(0)("MontoTotGrav") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MontoTotGrav"), 0))
                    .MontoTotOperacion = CDec(If(Ds.HeaderTable(0)("MontoTotOperacion") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MontoTotOperacion"), 0))
                    .MontTotRet = CDec(If(Ds.HeaderTable(0)("MontTotRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(0)("MontTotRet"), 0))
                End With

                'Impuestos retenidos
                Ds = Nothing
                ' Withheld taxes are matched on the detail book's Id column, the same
                ' RelationFieldName that the integrador tab for this book uses. The complement
                ' books below match on IdRet, IdDeriv or IdFideicom instead.
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_Retencion_ImpRetenidosBAL.BookName, String.Format("{0} = {1}", "Id", folio))
                If Ds IsNot Nothing Then
                    If Ds.HeaderTable.Rows.Count > 0 Then
                        ' The list is created only when tax rows exist, so
                        ' Totales.ImpuestosRetenidos stays unset for a document that has none.
                        Retencion.Totales.ImpuestosRetenidos = New List(Of CFDLib.Entities.Retenciones.ImpRetenidos)
                        For i = 0 To Ds.HeaderTable.Rows.Count - 1
                            Dim ImpRetenidos As CFDLib.Entities.Retenciones.ImpRetenidos = New CFDLib.Entities.Retenciones.ImpRetenidos
                            With ImpRetenidos
                                ' Decimal.MinValue marks a missing BaseRet, while a missing
                                ' MontoRet falls back to 0.
                                .BaseRet = CDec(If(Ds.HeaderTable.Rows(i)("BaseRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("BaseRet"), Decimal.MinValue))
                                .Impuesto = CStr(If(Ds.HeaderTable.Rows(i)("Impuesto") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Impuesto"), String.Empty))
                                .MontoRet = CDec(If(Ds.HeaderTable.Rows(i)("MontoRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontoRet"), 0))
                                .TipoPagoRet = CStr(If(Ds.HeaderTable.Rows(i)("TipoPagoRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("TipoPagoRet"), String.Empty))
                            End With
                            Retencion.Totales.ImpuestosRetenidos.Add(ImpRetenidos)
                        Next
                    End If
                End If

                'Enajenacion de acciones
                Ds = Nothing
                ' From here on, each complement book adds to the shared Complementos list. The
                ' list is created by the first book that has rows. It stays unset when no book has
                ' rows, and it is empty when rows exist but none pass their inclusion tests.
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_EnajenaciondeAccionesBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing Then
                    If Ds.HeaderTable.Rows.Count > 0 Then
                        Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                        For i = 0 To Ds.HeaderTable.Rows.Count - 1
                            Dim Unit_enajenacionacciones As CFDLib.Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity = New CFDLib.Entities.Retenciones.Complemento.EnajenacionDeAccionesEntity
                            With Unit_enajenacionacciones
                                ' An Enajenación row becomes a complement only when
                                ' ContratoIntermediacion has text. Rows without it are still read
                                ' and then dropped.
                                .ContratoIntermediacion = CStr(If(Ds.HeaderTable.Rows(i)("ContIntermediacion") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ContIntermediacion"), String.Empty))
                                .Ganancia = CDec(If(Ds.HeaderTable.Rows(i)("Ganancia") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Ganancia"), Decimal.MinValue))
                                .Perdida = CDec(If(Ds.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue))
                                .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                                'Agregar Complemento sólo si amerita
                                If Not String.IsNullOrEmpty(Unit_enajenacionacciones.ContratoIntermediacion) Then Retencion.Complementos.Add(Unit_enajenacionacciones)
                            End With
                        Next
                    End If
                End If

                'Dividendos
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_DividendosBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim Dividendos As CFDLib.Entities.Retenciones.Complemento.DividendosEntity = New CFDLib.Entities.Retenciones.Complemento.DividendosEntity()
                        With Dividendos
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            ' DividOUtil is built only when TipoSocDistrDiv is present; any of its
                            ' amounts that are missing hold Decimal.MinValue.
                            .DividOUtil = If(Ds.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.DividOUtilEntity() With {
                                                                                .CveTipDivOUtil = CStr(If(Ds.HeaderTable.Rows(i)("CveTipDivOUtil") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("CveTipDivOUtil"), String.Empty)),
                                                                                .MontDivAcumExt = CDec(If(Ds.HeaderTable.Rows(i)("MontDivAcumExt") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontDivAcumExt"), Decimal.MinValue)),
                                                                                .MontDivAcumNal = CDec(If(Ds.HeaderTable.Rows(i)("MontDivAcumNal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontDivAcumNal"), Decimal.MinValue)),
                                                                                .MontISRAcredNal = CDec(If(Ds.HeaderTable.Rows(i)("MontISRAcredNal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontISRAcredNal"), Decimal.MinValue)),
                                                                                .MontISRAcredRetExtranjero = CDec(If(Ds.HeaderTable.Rows(i)("MontISRAcredRetExtranjero") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontISRAcredRetExtranjero"), Decimal.MinValue)),
                                                                                .MontISRAcredRetMexico = CDec(If(Ds.HeaderTable.Rows(i)("MontISRAcredRetMexico") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontISRAcredRetMexico"), Decimal.MinValue)),
                                                                                .MontRetExtDivExt = CDec(If(Ds.HeaderTable.Rows(i)("MontRetExtDivExt") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontRetExtDivExt"), Decimal.MinValue)),
                                                                                .TipoSocDistrDiv = CStr(If(Ds.HeaderTable.Rows(i)("TipoSocDistrDiv") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("TipoSocDistrDiv"), String.Empty))
                                                                                                                 }, Nothing)
                            ' Remanente is built when ProporcionRem is present or when DividOUtil
                            ' was not built, so at least one of the two always exists. That
                            ' guarantee is what lets the check below read Remanente.ProporcionRem
                            ' without testing it for Nothing.
                            .Remanente = If(Ds.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value OrElse .DividOUtil Is Nothing, New CFDLib.Entities.Retenciones.Complemento.RemanenteEntity() With {
                                                                                .ProporcionRem = CDec(If(Ds.HeaderTable.Rows(i)("ProporcionRem") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ProporcionRem"), Decimal.MinValue))
                                                                                                              }, Nothing)
                        End With
                        ' Example: TipoSocDistrDiv and ProporcionRem both DBNull give no
                        ' DividOUtil and a Remanente holding Decimal.MinValue, so the row is
                        ' skipped. A ProporcionRem of 0.5 on its own builds a Remanente with 0.5,
                        ' and the row is added.
                        If Dividendos.DividOUtil IsNot Nothing OrElse Dividendos.Remanente.ProporcionRem <> Decimal.MinValue Then
                            Retencion.Complementos.Add(Dividendos)
                        End If
                    Next
                End If

                'Intereses
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_InteresesBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim Intereses As CFDLib.Entities.Retenciones.Complemento.InteresesEntity = New CFDLib.Entities.Retenciones.Complemento.InteresesEntity()
                        With Intereses
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            .MontIntNominal = CDec(If(Ds.HeaderTable.Rows(i)("MontIntNominal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontIntNominal"), Decimal.MinValue))
                            .MontIntReal = CDec(If(Ds.HeaderTable.Rows(i)("MontIntReal") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontIntReal"), Decimal.MinValue))
                            ' Boolean columns become the text "Si" or "No", and DBNull becomes
                            ' "No", so these three Intereses fields are never empty.
                            .OperFinancDerivad = If(Ds.HeaderTable.Rows(i)("OperFinancDerivad") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("OperFinancDerivad")), "Si", "No"), "No")
                            .Perdida = CDec(If(Ds.HeaderTable.Rows(i)("Perdida") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Perdida"), Decimal.MinValue))
                            .RetiroAORESRetInt = If(Ds.HeaderTable.Rows(i)("RetiroAORESRetInt") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("RetiroAORESRetInt")), "Si", "No"), "No")
                            .SistFinanciero = If(Ds.HeaderTable.Rows(i)("SistFinanciero") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("SistFinanciero")), "Si", "No"), "No")
                        End With
                        ' An Intereses row is kept only when MontIntNominal was present. Its other
                        ' amounts may still hold Decimal.MinValue.
                        If Intereses.MontIntNominal <> Decimal.MinValue Then
                            Retencion.Complementos.Add(Intereses)
                        End If
                    Next
                End If

                'Arrendamiento en fideicomiso
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_ArrendamientoenFideicomisoBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim ArrendamientoFideicomiso As CFDLib.Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity = New CFDLib.Entities.Retenciones.Complemento.ArrendamientoenfideicomisoEntity()
                        With ArrendamientoFideicomiso
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            .DeduccCorresp = CDec(If(Ds.HeaderTable.Rows(i)("DeduccCorresp") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DeduccCorresp"), Decimal.MinValue))
                            .DescrMontOtrosConceptDistr = CStr(If(Ds.HeaderTable.Rows(i)("DescrMontOtrosConceptDistr") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescrMontOtrosConceptDistr"), String.Empty))
                            .MontOtrosConceptDistr = CDec(If(Ds.HeaderTable.Rows(i)("MontOtrosConceptDistr") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontOtrosConceptDistr"), Decimal.MinValue))
                            .MontResFiscDistFibras = CDec(If(Ds.HeaderTable.Rows(i)("MontResFiscDistFibras") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontResFiscDistFibras"), Decimal.MinValue))
                            .MontTotRet = CDec(If(Ds.HeaderTable.Rows(i)("MontTotRet") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotRet"), Decimal.MinValue))
                            .PagProvEfecPorFiduc = CDec(If(Ds.HeaderTable.Rows(i)("PagProvEfecPorFiduc") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PagProvEfecPorFiduc"), Decimal.MinValue))
                            .RendimFideicom = CDec(If(Ds.HeaderTable.Rows(i)("RendimFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("RendimFideicom"), Decimal.MinValue))
                        End With
                        ' Inclusion depends on PagProvEfecPorFiduc alone. A row that has other
                        ' amounts but no PagProvEfecPorFiduc is dropped.
                        If ArrendamientoFideicomiso.PagProvEfecPorFiduc <> Decimal.MinValue Then
                            Retencion.Complementos.Add(ArrendamientoFideicomiso)
                        End If
                    Next
                End If

                'Pagos a extranjeros
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PagosaExtranjerosBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim PagosaExt As CFDLib.Entities.Retenciones.Complemento.PagosaextranjerosEntity = New CFDLib.Entities.Retenciones.Complemento.PagosaextranjerosEntity()
                        With PagosaExt
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            ' EsBenefEfectDelCobro is always "Si" or "No" at this point, so
                            ' whether NoBeneficiario is built depends only on
                            ' PaisDeResidParaEfecFisc being present.
                            .EsBenefEfectDelCobro = If(Ds.HeaderTable.Rows(i)("EsBenefEfectDelCobro") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("EsBenefEfectDelCobro")), "Si", "No"), "No")
                            .NoBeneficiario = If(String.IsNullOrEmpty(.EsBenefEfectDelCobro) OrElse Ds.HeaderTable.Rows(i)("PaisDeResidParaEfecFisc") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.PENoBeneficiarioEntity() With {
                                                    .ConceptoPago = CStr(If(Ds.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ConceptoPago"), String.Empty)),
                                                    .DescripcionConcepto = CStr(If(Ds.HeaderTable.Rows(i)("DescripcionConcepto") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescripcionConcepto"), String.Empty)),
                                                    .PaisDeResidParaEfecFisc = CStr(If(Ds.HeaderTable.Rows(i)("PaisDeResidParaEfecFisc") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PaisDeResidParaEfecFisc"), String.Empty))
                                                                                                                         }, Nothing)
                            ' Beneficiario is built only when NoBeneficiario was not, so each row
                            ' carries exactly one of the two.
                            .Beneficiario = If(.NoBeneficiario Is Nothing, New CFDLib.Entities.Retenciones.Complemento.PEBeneficiarioEntity() With {
                                                    .ConceptoPago = CStr(If(Ds.HeaderTable.Rows(i)("ConceptoPago") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("ConceptoPago"), String.Empty)),
                                                    .DescripcionConcepto = CStr(If(Ds.HeaderTable.Rows(i)("DescripcionConcepto") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescripcionConcepto"), String.Empty)),
                                                    .CURP = CStr(If(Ds.HeaderTable.Rows(i)("CURP") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("CURP"), String.Empty)),
                                                    .NomDenRazSocB = CStr(If(Ds.HeaderTable.Rows(i)("NomDenRazSocB") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("NomDenRazSocB"), String.Empty)),
                                                    .RFC = CStr(If(Ds.HeaderTable.Rows(i)("RFC") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("RFC"), String.Empty))
                                                                                                                      }, Nothing)
                        End With
                        ' The row is kept when it has a NoBeneficiario, or a Beneficiario whose
                        ' NomDenRazSocB has text. A Beneficiario with an empty name drops the row.
                        If Not PagosaExt.NoBeneficiario Is Nothing OrElse (Not PagosaExt.Beneficiario Is Nothing AndAlso Not String.IsNullOrEmpty(PagosaExt.Beneficiario.NomDenRazSocB)) Then
                            Retencion.Complementos.Add(PagosaExt)
                        End If
                    Next i
                End If

                'Premios
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PremiosBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim Premios As CFDLib.Entities.Retenciones.Complemento.PremiosEntity = New CFDLib.Entities.Retenciones.Complemento.PremiosEntity()
                        With Premios
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            .EntidadFederativa = CStr(If(Ds.HeaderTable.Rows(i)("Entidadfederativa") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Entidadfederativa"), String.Empty))
                            .MontTotPago = CDec(If(Ds.HeaderTable.Rows(i)("MontTotPago") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotPago"), Decimal.MinValue))
                            .MontTotPagoExent = CDec(If(Ds.HeaderTable.Rows(i)("MontTotPagoExent") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotPagoExent"), Decimal.MinValue))
                            ' MontTotPagoGrav is read from the premios book's MontoTotGrav column.
                            .MontTotPagoGrav = CDec(If(Ds.HeaderTable.Rows(i)("MontoTotGrav") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontoTotGrav"), Decimal.MinValue))
                        End With
                        ' A Premios row counts only when EntidadFederativa has text.
                        If Not String.IsNullOrEmpty(Premios.EntidadFederativa) Then
                            Retencion.Complementos.Add(Premios)
                        End If
                    Next
                End If

                'Fideicomiso no empresarial
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_FideicomisoNoEmpresarialBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim FideicomisoNE As CFDLib.Entities.Retenciones.Complemento.FideicomisonoempresarialEntity = New CFDLib.Entities.Retenciones.Complemento.FideicomisonoempresarialEntity()
                        With FideicomisoNE
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            ' Each of the three fideicomiso parts is built only when its driving
                            ' amount column is present: MontTotEgresPeriodo,
                            ' MontTotEntradasPeriodo or MontRetRelPagFideic. The concept text
                            ' comes from Concepto1 for outflows and Concepto2 for inflows.
                            .DeduccOSalidas = If(Ds.HeaderTable.Rows(i)("MontTotEgresPeriodo") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.DeduccOSalidasEntity() With {
                                                    .IntegracEgresos = New CFDLib.Entities.Retenciones.Complemento.IntegracEgresosEntity() With {.Concepto = CStr(If(Ds.HeaderTable.Rows(i)("Concepto1") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Concepto1"), String.Empty))},
                                                                                    .MontTotEgresPeriodo = CDec(If(Ds.HeaderTable.Rows(i)("MontTotEgresPeriodo") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotEgresPeriodo"), Decimal.MinValue)),
                                                                                    .PartPropDelFideicom = CDec(If(Ds.HeaderTable.Rows(i)("PartPropDelFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PartPropDelFideicom"), Decimal.MinValue)),
                                                                                    .PropDelMontTot = CDec(If(Ds.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue))
                                                                                                                                  }, Nothing)
                            .IngresosOEntradas = If(Ds.HeaderTable.Rows(i)("MontTotEntradasPeriodo") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.IngresosOEntradasEntity() With {
                                                    .IntegracIngresos = New CFDLib.Entities.Retenciones.Complemento.IntegracIngresosEntity() With {.Concepto = CStr(If(Ds.HeaderTable.Rows(i)("Concepto2") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Concepto2"), String.Empty))},
                                                                                    .MontTotEntradasPeriodo = CDec(If(Ds.HeaderTable.Rows(i)("MontTotEntradasPeriodo") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotEntradasPeriodo"), Decimal.MinValue)),
                                                                                    .PartPropAcumDelFideicom = CDec(If(Ds.HeaderTable.Rows(i)("PartPropAcumDelFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PartPropAcumDelFideicom"), Decimal.MinValue)),
                                                                                    .PropDelMontTot = CDec(If(Ds.HeaderTable.Rows(i)("PropDelMontTot") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PropDelMontTot"), Decimal.MinValue))
                                                                                                                                    }, Nothing)
                            .RetEfectFideicomiso = If(Ds.HeaderTable.Rows(i)("MontRetRelPagFideic") IsNot DBNull.Value, New CFDLib.Entities.Retenciones.Complemento.RetEfectFideicomisoEntity() With {
                                                    .DescRetRelPagFideic = CStr(If(Ds.HeaderTable.Rows(i)("DescRetRelPagFideic") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescRetRelPagFideic"), String.Empty)),
                                                    .MontRetRelPagFideic = CDbl(If(Ds.HeaderTable.Rows(i)("MontRetRelPagFideic") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontRetRelPagFideic"), Decimal.MinValue))
                                                                                                               }, Nothing)
                        End With
                        ' The complement is added when any of its three parts exists, so a row
                        ' with all three driving columns DBNull is dropped.
                        If FideicomisoNE.DeduccOSalidas IsNot Nothing OrElse _
                           FideicomisoNE.IngresosOEntradas IsNot Nothing OrElse _
                           FideicomisoNE.RetEfectFideicomiso IsNot Nothing Then
                            Retencion.Complementos.Add(FideicomisoNE)
                        End If
                    Next
                End If

                'Planes de retiro
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_PlanesDeRetiroBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim PlanesRetiro As CFDLib.Entities.Retenciones.Complemento.PlanesderetiroEntity = New CFDLib.Entities.Retenciones.Complemento.PlanesderetiroEntity()
                        With PlanesRetiro
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            ' Planes de retiro flags become "Si" or "No". A DBNull here becomes
                            ' empty text, not "No" as in Intereses and Pagos a extranjeros.
                            .HuboRetirosAnioInmAnt = If(Ds.HeaderTable.Rows(i)("HuboRetirosAnioInmAnt") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("HuboRetirosAnioInmAnt")), "Si", "No"), String.Empty)
                            .HuboRetirosAnioInmAntPer = If(Ds.HeaderTable.Rows(i)("HuboRetirosAnioInmAntPer") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("HuboRetirosAnioInmAntPer")), "Si", "No"), String.Empty)
                            .MontIntRealesDevengAniooInmAnt = CDec(If(Ds.HeaderTable.Rows(i)("MontIntRealesDevengAniooInmAnt") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontIntRealesDevengAniooInmAnt"), Decimal.MinValue))
                            .MontTotAportAnioInmAnterior = CDec(If(Ds.HeaderTable.Rows(i)("MontTotAportAnioInmAnterior") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotAportAnioInmAnterior"), Decimal.MinValue))
                            .MontTotExedenteAnioInmAnt = CDec(If(Ds.HeaderTable.Rows(i)("MontTotExedenteAnioInmAnt") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotExedenteAnioInmAnt"), Decimal.MinValue))
                            .MontTotExentRetiradoAnioInmAnt = CDec(If(Ds.HeaderTable.Rows(i)("MontTotExentRetiradoAnioInmAnt") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotExentRetiradoAnioInmAnt"), Decimal.MinValue))
                            .MontTotRetiradoAnioInmAnt = CDec(If(Ds.HeaderTable.Rows(i)("MontTotRetiradoAnioInmAnt") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotRetiradoAnioInmAnt"), Decimal.MinValue))
                            .MontTotRetiradoAnioInmAntPer = CDec(If(Ds.HeaderTable.Rows(i)("MontTotRetiradoAnioInmAntPer") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotRetiradoAnioInmAntPer"), Decimal.MinValue))
                            .SistemaFinanc = If(Ds.HeaderTable.Rows(i)("SistemaFinanc") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("SistemaFinanc")), "Si", "No"), String.Empty)
                        End With
                        ' A Planes de retiro row is kept only when MontIntRealesDevengAniooInmAnt
                        ' was present.
                        If PlanesRetiro.MontIntRealesDevengAniooInmAnt <> Decimal.MinValue Then
                            Retencion.Complementos.Add(PlanesRetiro)
                        End If
                    Next
                End If

                'Intereses hipotecarios
                Ds = Nothing
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_InteresesHipotecariosBAL.BookName, String.Format("{0} = {1}", "IdRet", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim IntHipotecarios As CFDLib.Entities.Retenciones.Complemento.IntereseshipotecariosEntity = New CFDLib.Entities.Retenciones.Complemento.IntereseshipotecariosEntity()
                        With IntHipotecarios
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            ' CredInstFin maps to CreditoDeInstFinanc as "Si" or "No", or empty
                            ' text when DBNull. The SalInsoluto column feeds SaldoInsoluto.
                            .CreditoDeInstFinanc = If(Ds.HeaderTable.Rows(i)("CredInstFin") IsNot DBNull.Value, If(CBool(Ds.HeaderTable.Rows(i)("CredInstFin")), "Si", "No"), String.Empty)
                            .MontTotIntNominalesDev = CDec(If(Ds.HeaderTable.Rows(i)("MontTotIntNominalesDev") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotIntNominalesDev"), Decimal.MinValue))
                            .MontTotIntNominalesDevYPag = CDec(If(Ds.HeaderTable.Rows(i)("MontTotIntNominalesDevYPag") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotIntNominalesDevYPag"), Decimal.MinValue))
                            .MontTotIntRealPagDeduc = CDec(If(Ds.HeaderTable.Rows(i)("MontTotIntRealPagDeduc") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontTotIntRealPagDeduc"), Decimal.MinValue))
                            .NumContrato = CStr(If(Ds.HeaderTable.Rows(i)("NumContrato") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("NumContrato"), String.Empty))
                            .PropDeducDelCredit = CDec(If(Ds.HeaderTable.Rows(i)("PropDeducDelCredit") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("PropDeducDelCredit"), Decimal.MinValue))
                            .SaldoInsoluto = CDec(If(Ds.HeaderTable.Rows(i)("SalInsoluto") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("SalInsoluto"), Decimal.MinValue))
                        End With
                        ' An Intereses hipotecarios row is kept only when SaldoInsoluto was
                        ' present.
                        If IntHipotecarios.SaldoInsoluto <> Decimal.MinValue Then
                            Retencion.Complementos.Add(IntHipotecarios)
                        End If
                    Next
                End If

                'Operaciones con derivados
                Ds = Nothing
                ' Derivatives are matched on IdDeriv, the RelationFieldName given to their
                ' integrador tab.
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_OperacionesConDerivadosBAL.BookName, String.Format("{0} = {1}", "IdDeriv", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim OperacionesConDerivados As CFDLib.Entities.Retenciones.Complemento.OperacionesconderivadosEntity = New CFDLib.Entities.Retenciones.Complemento.OperacionesconderivadosEntity()
                        With OperacionesConDerivados
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            .MontGanAcum = CDec(If(Ds.HeaderTable.Rows(i)("MontGanAcum") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontGanAcum"), Decimal.MinValue))
                            .MontPerdDed = CDec(If(Ds.HeaderTable.Rows(i)("MontPerdDed") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("MontPerdDed"), Decimal.MinValue))
                        End With
                        ' Kept only when MontGanAcum was present; a row with only MontPerdDed does
                        ' not qualify.
                        If OperacionesConDerivados.MontGanAcum <> Decimal.MinValue Then
                            Retencion.Complementos.Add(OperacionesConDerivados)
                        End If
                    Next
                End If

                'Sector financiero
                Ds = Nothing
                ' Sector financiero rows are matched on IdFideicom, so the folio is compared with
                ' that column, which is the same relation field as on the tab for this book.
                Ds = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_SectorFinacieroBAL.BookName, String.Format("{0} = {1}", "IdFideicom", folio))
                If Ds IsNot Nothing AndAlso Ds.HeaderTable.Rows.Count > 0 Then
                    If Retencion.Complementos Is Nothing Then Retencion.Complementos = New List(Of CFDLib.Entities.Retenciones.Complemento.IComplementoEntity)
                    For i = 0 To Ds.HeaderTable.Rows.Count - 1
                        Dim sectorFinanciero As CFDLib.Entities.Retenciones.Complemento.SectorFinancieroEntity = New CFDLib.Entities.Retenciones.Complemento.SectorFinancieroEntity
                        With sectorFinanciero
                            .Version = CStr(If(Ds.HeaderTable.Rows(i)("Version") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("Version"), "3.0"))
                            .DescripFideicom = CStr(If(Ds.HeaderTable.Rows(i)("DescripFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("DescripFideicom"), String.Empty))
                            .IdFideicom = CStr(If(Ds.HeaderTable.Rows(i)("IdFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("IdFideicom"), String.Empty))
                            .NomFideicom = CStr(If(Ds.HeaderTable.Rows(i)("NomFideicom") IsNot DBNull.Value, Ds.HeaderTable.Rows(i)("NomFideicom"), String.Empty))
                        End With
                        ' Kept only when IdFideicom has text.
                        If Not String.IsNullOrEmpty(sectorFinanciero.IdFideicom) Then
                            Retencion.Complementos.Add(sectorFinanciero)
                        End If
                    Next
                End If
            End If
        End If
        ' Returns the entity whether or not the header row existed. GetComprobanteXML and
        ' ExportToXML read Retenciones directly, which is safe to do because it is always created
        ' at the top of this method.
        Return Retencion
    End Function

#Region "clases internal books"
    ''' <summary>
    ''' Defines or redefines a view template named ViewName over the master book. It copies the
    ''' master template's fields, links the view to the book and its parent template, reuses the Id
    ''' of an existing template with that name, applies visibility for known view names, and saves.
    ''' Returns whatever Save returns. Any failure is rethrown wrapped with the "Error al definir
    ''' las vistas" prefix.
    ''' </summary>
    Public Function GetOrCreateView(ByVal ViewName As String) As Integer
        Try
            Dim CurrentView As New CoreFoundation.eBook.BusinessLayer.CLS_View

            ' If GetBook returns Nothing, reading TemplateId throws, and the catch wraps that
            ' error.
            Dim MasterBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(Me.m_bookName)
            Dim MasterTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template(MasterBook.TemplateId)
            Dim CurrentTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName)

            With CurrentView
                CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Description = ViewName
                ' The view receives the master template's Fields collection, so the fields looked
                ' up below come from that collection.
                CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields = MasterTemplate.Fields
                CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).BookId = MasterBook.Id
                CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).ParentTemplate = MasterBook.TemplateId

                If CurrentTemplate IsNot Nothing And CurrentTemplate.Id > 0 Then
                    ' Carrying over the Id of an existing template with this name lets Save act on
                    ' that record rather than starting a second view with the same name.
                    CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Id = CurrentTemplate.Id
                End If
            End With

            ' Variable names do not all match the fields they hold: CveRetenc holds FolioInt,
            ' Nacional holds CURPR, and Extranjero holds RFCRecep. Each field is found by name in
            ' the "E" section, so these names must exist in GetTemplateFieldCollection.
            Dim KeyField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("Serie", "E"c)
            Dim CveRetenc As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("FolioInt", "E"c)
            Dim NacionalRecepor As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("Nacionalidad", "E"c)
            Dim Nacional As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("CURPR", "E"c)
            Dim Extranjero As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("RFCRecep", "E"c)
            Dim NomDenRazSocR As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("NomDenRazSocR", "E"c)
            Dim NumRegIdTrib As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("NumRegIdTrib", "E"c)
            Dim CURPE As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("CURPE", "E"c)
            Dim IdField As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("Id", "E"c)
            Dim IsGenerated As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Fields.GetField("IsGenerated", "E"c)

            ' Only "EmisorView" changes visibility; any other name saves a view that keeps the
            ' master template's Hide flags. For EmisorView, Serie, FolioInt, NomDenRazSocR and Id
            ' are shown, and the other listed fields are hidden.
            Select Case ViewName
                Case "EmisorView"
                    CURPE.Hide = True
                    CveRetenc.Hide = False
                    KeyField.Hide = False
                    NacionalRecepor.Hide = True
                    Nacional.Hide = True
                    Extranjero.Hide = True
                    NomDenRazSocR.Hide = False
                    NumRegIdTrib.Hide = True
                    IdField.Hide = False
                    IsGenerated.Hide = True
            End Select
            Return CType(CurrentView, CoreFoundation.eBook.BusinessLayer.CLS_Template).Save()
        Catch ex As Exception
            Throw New Exception(String.Format("Error al definir las vistas: {0}", ex.Message), ex)
        End Try
    End Function


    ''' <summary>
    ''' Cancels a stamped retención at the configured PAC and records the cancellation locally. It
    ''' reads a fresh general configuration rather than gGeneralConfig and refuses outside
    ''' production. It takes the emisor RFC from the company record and the certificate active at
    ''' FechaExp, then calls that PAC's cancel method. The BAL objects here are built without
    ''' assigning ConnectionString. The PAC's reply text is returned unchanged.
    ''' </summary>
    Public Function CancelarRetencion(ByVal RetencionInfo As CFDLib.Entities.Retenciones.RetencionesEntity) As String
        Dim GeneralConfig As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
        If Not GeneralConfig Is Nothing Then
            ' Cancellation is sent only in production; test mode throws mgNotProductionModeCancel
            ' before any PAC call or local change.
            If Not GeneralConfig.CFDIEnProduccion Then Throw New Exception(ResStrRes.mgNotProductionModeCancel)
        End If

        Dim legalEntidadBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
        Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = legalEntidadBAL.GetCompaniaInfo()
        ' Overwrites the emisor RFC on the caller's entity with the company RFC, which each cancel
        ' call sends.
        RetencionInfo.Emisor.RFCEmisor = CompaniaInfo.Rfc

        Dim CertificadoBAL As New CLS_CertificadoBAL()
        Dim CertificadoInfo As CLS_CertificadoInfo = CertificadoBAL.GetCertificadoActivo(RetencionInfo.Retenciones.FechaExp)

        Dim GeneralConfigurationBAL = New CLS_GeneralConfigBAL()
        Dim PACConfigurationBAL As CLS_ConfiguracionPacBAL = New CLS_ConfiguracionPacBAL()
        ' PAC credentials are read whatever the PSE is. SolucionFactible and InvoiceOne use them,
        ' while the Comercio Digital call uses only the certificate data.
        Dim PACConfigurationInfo = PACConfigurationBAL.GetConfiguracionPAC()

        Dim Resultado As String
        Dim CFD30 As CFDLib.Bussines.RetencionHandler = New CFDLib.Bussines.RetencionHandler()
        Resultado = String.Empty

        ' Each PAC needs different key material. SolucionFactible and Comercio Digital take the
        ' certificate password plus the key and certificate bytes. InvoiceOne takes a PFX file,
        ' its password and an array holding the single UUID. Finkok, Prodigia and any other PSE
        ' throw "No implementado" before the local status changes.
        Select Case GeneralConfig.PSECFDI
            Case CLS_GeneralConfigInfo.ePSECFDI.SolucionFactible
                Resultado = CFD30.SolucionFactibleCancelarCFDIRetencion(PACConfigurationInfo.Usuario, PACConfigurationInfo.Password, CertificadoInfo.Password, RetencionInfo.Emisor.RFCEmisor, RetencionInfo.Retenciones.UUID, CertificadoInfo.KeyFileBytes, CertificadoInfo.CetificateFileBytes, GeneralConfig.CFDIEnProduccion)

            Case CLS_GeneralConfigInfo.ePSECFDI.InvoiceOne
                Dim lstuuids = New String() {RetencionInfo.Retenciones.UUID}
                Resultado = CFD30.InvoiceOneCancelaCFDIRetencion(PACConfigurationInfo.Usuario, PACConfigurationInfo.Password, RetencionInfo.Emisor.RFCEmisor, lstuuids, CertificadoInfo.PfxFile, CertificadoInfo.PfxPassword)

            Case CLS_GeneralConfigInfo.ePSECFDI.cfdiPAC
                Resultado = CFD30.ComercioDigitalCancelaCFDIRetencion(RetencionInfo.Emisor.RFCEmisor, RetencionInfo.Retenciones.UUID, CertificadoInfo.Password, CertificadoInfo.KeyFileBytes, CertificadoInfo.CetificateFileBytes, GeneralConfig.CFDIEnProduccion)

            Case Else
                Throw New Exception("No implementado")

        End Select
        ' The local status is set whatever text the PAC returned; the reply is not inspected here,
        ' so the caller must read the returned text to learn the PAC's answer. An exception from
        ' the PAC call skips these lines and leaves the record unchanged.
        RetencionInfo.Retenciones.CancelledOn = Now()
        RetencionInfo.Retenciones.IsCancelled = True
        RetencionInfo.Retenciones.IsCancelledSAT = True

        Me.m_dalRetencion.UpdateEstatusCancelado(RetencionInfo.Retenciones)
        Return Resultado
    End Function

    Public Function RetryCancelarRetencion(ByVal RetencionInfp As CFDLib.Entities.Retenciones.RetencionesEntity) As Integer

    End Function

    ''' <summary>
    ''' Returns the Id of the filter described as "Retenciones Filter" on the m_bookName template,
    ''' creating it with two prompted conditions and a custom selection when it is absent. The
    ''' object used for the search is the same one that gets saved, so its TemplateId and
    ''' description serve as both the lookup key and the new record. Throws when the template has no
    ''' positive Id.
    ''' </summary>
    Public Function GetOrCreateretencionesFilter() As Integer
        Dim FilterDefinitionInfo As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
        Dim result As Integer = 0
        Dim CurrentTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template(Me.m_bookName)
        If CurrentTemplate IsNot Nothing Then
            If CurrentTemplate.Id > 0 Then

                Dim OrderInfoFilterCollection As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters)
                Dim FilterDescription As String = "Retenciones Filter"
                FilterDefinitionInfo = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters With {.TemplateId = CurrentTemplate.Id, .FilterDescription = FilterDescription}
                ' FindBy receives the partly filled definition as a search example. If any match
                ' exists, the first one's FilterId is returned and nothing is saved.
                OrderInfoFilterCollection = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(FilterDefinitionInfo)
                If OrderInfoFilterCollection Is Nothing OrElse OrderInfoFilterCollection.Count <= 0 Then

                    If FilterDefinitionInfo.FilterCollection Is Nothing Then FilterDefinitionInfo.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                    ' Both prompts ask for a value on the Id field of the header ("E") section,
                    ' and both are mandatory; they differ only in operator, description and
                    ' variable name.
                    FilterDefinitionInfo.FilterCollection.Add(New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail With {.Ask = True,
                                             .FieldBookType = "E",
                                             .FieldDescription = "Tipo Retencion",
                                             .FieldName = "Id",
                                             .Obligatorio = True,
                                             .Operator = "igual a",
                                             .SectionType = "C",
                                             .VariableName = "TipoRetencion"})
                    FilterDefinitionInfo.FilterCollection.Add(New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail With {.Ask = True,
                                             .FieldBookType = "E",
                                             .FieldDescription = "Cve Retenc",
                                             .FieldName = "Id",
                                             .Obligatorio = True,
                                             .Operator = "incluyendo",
                                             .SectionType = "C",
                                             .VariableName = "CveRetenc"})

                    ' The resolved selection reads [Emision].[IsGenerated] IS NULL AND [Id] IN
                    ' (SELECT [Id] from [RetencionesNoemitidasView]) AND [Id] >= Id.
                    FilterDefinitionInfo.FilterSelection = String.Format("[Emision].[{0}] IS NULL AND [Id] IN (SELECT [Id] from [{1}]) AND [Id] >= {2}", "IsGenerated", "RetencionesNoemitidasView", "Id")
                    FilterDefinitionInfo.ModifiedQuery = True
                    result = FilterDefinitionInfo.Save
                    Return result
                End If

                result = OrderInfoFilterCollection(0).FilterId
                Return result
            End If
        End If

        Throw New Exception(String.Format("No se encontro la plantilla para el libro {0}", Me.m_bookName))
    End Function

    ''' <summary>
    ''' Same get-or-create pattern as GetOrCreateretencionesFilter, under the description
    ''' "Prestación de Servicios" and with no prompted conditions. GetOrCreateDefaultSubset uses the
    ''' Id it returns.
    ''' </summary>
    Public Function GetOrCreatePreRetencionesFilter() As Integer
        Dim FilterDefinitionInfo As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
        Dim result As Integer = 0
        Dim CurrentTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template(Me.m_bookName)
        If CurrentTemplate IsNot Nothing Then
            If CurrentTemplate.Id > 0 Then

                Dim OrderInfoFilterCollection As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters)
                Dim FilterDescription As String = "Prestación de Servicios"
                FilterDefinitionInfo = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters With {.TemplateId = CurrentTemplate.Id, .FilterDescription = FilterDescription}
                OrderInfoFilterCollection = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(FilterDefinitionInfo)
                If OrderInfoFilterCollection Is Nothing OrElse OrderInfoFilterCollection.Count <= 0 Then

                    If FilterDefinitionInfo.FilterCollection Is Nothing Then FilterDefinitionInfo.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                    ' Only the first format argument appears in the pattern, so the selection
                    ' resolves to [Emision].[IsGenerated] IS NULL.
                    FilterDefinitionInfo.FilterSelection = String.Format("[Emision].[{0}] IS NULL", "IsGenerated", "RetencionesNoemitidasView")
                    FilterDefinitionInfo.ModifiedQuery = True
                    result = FilterDefinitionInfo.Save
                    Return result
                End If

                result = OrderInfoFilterCollection(0).FilterId
                Return result
            End If
        End If

        Throw New Exception(String.Format("No se encontro la plantilla para el libro {0}", Me.m_bookName))
    End Function

    ''' <summary>
    ''' Returns a new entity whose parts are assigned from Op_Info, after writing the company
    ''' business name and RFC onto the Emisor. That Emisor is the same object Op_Info holds, so
    ''' Op_Info's Emisor changes too, and a Nothing Emisor throws here.
    ''' CreateCfdWithLorvavexLibrary2 calls this just before signing.
    ''' </summary>
    Public Function ComplementRetencion(ByVal Op_Info As CFDLib.Entities.Retenciones.RetencionesEntity, ByVal m_CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As CFDLib.Entities.Retenciones.RetencionesEntity
        Dim OperacionInfos As New CFDLib.Entities.Retenciones.RetencionesEntity
        OperacionInfos.Complementos = Op_Info.Complementos
        OperacionInfos.Periodo = Op_Info.Periodo
        OperacionInfos.Retenciones = Op_Info.Retenciones
        OperacionInfos.Emisor = Op_Info.Emisor
        OperacionInfos.Emisor.NomDenRazSocE = m_CompaniaInfo.RazonSocial
        OperacionInfos.Emisor.RFCEmisor = m_CompaniaInfo.Rfc
        OperacionInfos.Receptor = Op_Info.Receptor
        OperacionInfos.Totales = Op_Info.Totales
        Return OperacionInfos
    End Function

    ''' <summary>
    ''' Finds the integrador with clave m_DefaultIntegradorCode and returns it when its Id is
    ''' positive. Otherwise, if the master book exists, it saves the integrador, links it to the
    ''' default subset, and adds one tab per registered detail book, skipping any tab that already
    ''' exists. If the master book is missing it returns Nothing. OrderIndex values 1 to 12 fix the
    ''' tab order, and each RelationFieldName matches the column GetRetencion filters that book on.
    ''' </summary>
    Public Function GetOrCreateDefaultIntegrador() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
        Dim Entity As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = Nothing

        ' Verificamos si el integrador estándar de Retenciones existe.
        Dim integradorConfigBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
        Dim integradorInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = integradorConfigBAL.GetEntityObject(m_DefaultIntegradorCode)
        If integradorInfo IsNot Nothing Then
            If integradorInfo.Id > 0 Then
                Entity = integradorInfo
                Return Entity
            End If
        End If

        Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim MasterBookId As Integer = bookBAL.GetId(Me.m_bookName)
        If MasterBookId > 0 Then
            ' A record found with a non-positive Id is reused and filled in rather than replaced
            ' by a new object.
            If integradorInfo Is Nothing Then
                integradorInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo
            End If
            integradorInfo.BookId = MasterBookId
            integradorInfo.Clave = m_DefaultIntegradorCode
            integradorInfo.Descripcion = "Integrador Estándar de Retenciones Emitidas"
            integradorInfo.Nombre = "Integrador Estándar de Retenciones Emitidas"
            integradorInfo.ScheduleId = 0
            integradorInfo.UsarAgenda = False
            ' The Id returned by Save becomes the IdConfiguracion of every tab below, which is
            ' what attaches the tabs to this integrador.
            integradorInfo.Id = integradorConfigBAL.Save(integradorInfo)

            ' The subset link is saved without checking for an existing one. This branch runs only
            ' when no usable integrador was found, and the master book check above means the
            ' default subset can be created.
            Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Me.GetOrCreateDefaultSubset
            Dim SubsetIntegradortBAL = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubConjuntosIntegradorBAL
            Dim SubConjuntoIntegradorInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubConjuntosIntegradorInfo
            With SubConjuntoIntegradorInfo
                .IntegradorId = integradorInfo.Id
                .SubconjuntoId = SubsetInfo.Id
                .SubconjuntoName = SubsetInfo.Title
            End With
            SubsetIntegradortBAL.Save(SubConjuntoIntegradorInfo)

            ' Una pestana por cada libro agregado como detalle de Retenciones.
            ' Pestana para ImpRetenidos
            Dim id_impretenciones As Integer = bookBAL.GetId(CLS_Retencion_ImpRetenidosBAL.BookName)
            ' Each tab block repeats one pattern: skip the block if the detail book is not
            ' registered, search tabs by BookId and IdConfiguracion, and save only when none
            ' match. This first tab is the only Multiple_Detail one and relates on Id, matching
            ' the withheld-tax lookup in GetRetencion.
            If id_impretenciones > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_impretenciones
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_impretenciones
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 1
                    EntityPestana.PageDescription = "Retenciones Emitidas"
                    EntityPestana.PageName = "pageCfdi"
                    EntityPestana.RelationFieldName = "Id"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Multiple_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            ' Pestana para Arrendamiento en Fideicomiso
            Dim id_arrfid As Integer = bookBAL.GetId(CLS_ArrendamientoenFideicomisoBAL.BookName)
            ' Arrendamiento en fideicomiso tab at position 2, Individual_Detail on IdRet, like the
            ' matching GetRetencion lookup. A detail book that is not registered leaves a gap in
            ' the numbering rather than shifting the later tabs.
            If id_arrfid > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_arrfid
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_arrfid
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 2
                    EntityPestana.PageDescription = "Arrendamientos en Fideicomiso"
                    EntityPestana.PageName = "pageArrFid"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            ' Pestana para Dividendos
            Dim id_divi As Integer = bookBAL.GetId(CLS_DividendosBAL.BookName)
            ' Dividendos tab at position 3, related on IdRet.
            If id_divi > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_divi
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_divi
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 3
                    EntityPestana.PageDescription = "Dividendos o Utilidades"
                    EntityPestana.PageName = "pageDiv"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            ' Pestana para Enajenacion de Acciones
            Dim id_gana As Integer = bookBAL.GetId(CLS_EnajenaciondeAccionesBAL.BookName)
            ' Enajenación de acciones tab at position 4, on IdRet; GetRetencion reads this book on
            ' the same column.
            If id_gana > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_gana
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then
                    EntityPestana.BookId = id_gana
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 4
                    EntityPestana.PageDescription = "Enajenacion De Acciones"
                    EntityPestana.PageName = "pageGanancias"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_fideicomiso As Integer = bookBAL.GetId(CLS_FideicomisoNoEmpresarialBAL.BookName)
            ' Fideicomiso no empresarial tab at position 5, related on IdRet.
            If id_fideicomiso > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_fideicomiso
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_fideicomiso
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 5
                    EntityPestana.PageDescription = "Fideicomiso No Empresarial"
                    EntityPestana.PageName = "pageFidEmpre"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_intereses As Integer = bookBAL.GetId(CLS_InteresesBAL.BookName)
            ' Intereses tab at position 6, related on IdRet.
            If id_intereses > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_intereses
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_intereses
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 6
                    EntityPestana.PageDescription = "Intereses"
                    EntityPestana.PageName = "pageIntereses"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_interesesHipo As Integer = bookBAL.GetId(CLS_InteresesHipotecariosBAL.BookName)
            ' Intereses hipotecarios tab at position 7, related on IdRet.
            If id_interesesHipo > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_interesesHipo
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_interesesHipo
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 7
                    EntityPestana.PageDescription = "Intereses Hipotecarios"
                    EntityPestana.PageName = "pageInterHipo"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_opderiv As Integer = bookBAL.GetId(CLS_OperacionesConDerivadosBAL.BookName)
            ' Operaciones con derivados tab at position 8. Unlike the IdRet tabs, it relates on
            ' IdDeriv, the column GetRetencion filters this book on.
            If id_opderiv > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_opderiv
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_opderiv
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 8
                    EntityPestana.PageDescription = "Operaciones Financieras Derivadas"
                    EntityPestana.PageName = "pageOpeDeriv"
                    EntityPestana.RelationFieldName = "IdDeriv"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_pagAEx As Integer = bookBAL.GetId(CLS_PagosaExtranjerosBAL.BookName)
            ' Pagos a extranjeros tab at position 9, related on IdRet.
            If id_pagAEx > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_pagAEx
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_pagAEx
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 9
                    EntityPestana.PageDescription = "Pagos a Extranjeros"
                    EntityPestana.PageName = "pagosAExt"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_planesRet As Integer = bookBAL.GetId(CLS_PlanesDeRetiroBAL.BookName)
            ' Planes de retiro tab at position 10, related on IdRet.
            If id_planesRet > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_planesRet
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_planesRet
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 10
                    EntityPestana.PageDescription = "Planes De Retiro"
                    EntityPestana.PageName = "planesDeRetiro"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_premios As Integer = bookBAL.GetId(CLS_PremiosBAL.BookName)
            ' Premios tab at position 11, related on IdRet.
            If id_premios > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_premios
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_premios
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 11
                    EntityPestana.PageDescription = "Premios"
                    EntityPestana.PageName = "premios"
                    EntityPestana.RelationFieldName = "IdRet"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If

            Dim id_sectorFin As Integer = bookBAL.GetId(CLS_SectorFinacieroBAL.BookName)
            ' Sector financiero tab at position 12, related on IdFideicom to match its
            ' GetRetencion lookup.
            If id_sectorFin > 0 Then
                Dim pestanasBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorPestanasBAL
                Dim EntityPestana As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo
                EntityPestana.BookId = id_sectorFin
                EntityPestana.IdConfiguracion = integradorInfo.Id

                Dim pestanasInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo) = pestanasBAL.FindBy(EntityPestana)
                If pestanasInfoColl Is Nothing OrElse pestanasInfoColl.Count <= 0 Then

                    EntityPestana.BookId = id_sectorFin
                    EntityPestana.IdConfiguracion = integradorInfo.Id
                    EntityPestana.OrderIndex = 12
                    EntityPestana.PageDescription = "Sector Financiero(Fideicomisos)"
                    EntityPestana.PageName = "sectorFin"
                    EntityPestana.RelationFieldName = "IdFideicom"
                    EntityPestana.RelationType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorPestanasInfo.eRelationType.Individual_Detail
                    pestanasBAL.Save(EntityPestana)
                End If
            End If
            ' Returned after creation with the Id set by Save, whether or not every tab could be
            ' added.
            Entity = integradorInfo
        End If

        Return Entity
    End Function 'GetOrCreateDefaultIntegrador

    ''' <summary>
    ''' Returns the subset with code m_DefaultSubsetCode, or creates one over the master book titled
    ''' "Retenciones por Emitir". The new subset allows new and edited records, shows the Excel and
    ''' preview buttons, and uses the GetOrCreatePreRetencionesFilter filter. Returns Nothing when
    ''' neither the subset nor the master book exists.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim Entity As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing

        Dim subsetConfBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        Dim subSetConfInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subsetConfBAL.GetSubSetConfiguration(m_DefaultSubsetCode)
        If subSetConfInfo IsNot Nothing Then
            Entity = subSetConfInfo
        Else
            Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim MasterBookId As Integer = bookBAL.GetId(Me.m_bookName)
            If MasterBookId > 0 Then
                subSetConfInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                subSetConfInfo.AllowEdit = True
                subSetConfInfo.AllowNew = True
                subSetConfInfo.Code = m_DefaultSubsetCode
                subSetConfInfo.DisplayEmailButton = False
                subSetConfInfo.DisplayExcelButton = True
                subSetConfInfo.DisplayPreviewButton = True
                subSetConfInfo.SourceId = MasterBookId
                subSetConfInfo.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Libro
                subSetConfInfo.Title = "Retenciones por Emitir"
                ' Getting the filter may itself create the filter, so this call can write the
                ' filter record before the subset is saved.
                subSetConfInfo.FilterId = Me.GetOrCreatePreRetencionesFilter
                subSetConfInfo.Id = subsetConfBAL.Save(subSetConfInfo)
                Entity = subSetConfInfo
            End If
        End If
        Return Entity
    End Function


    ''' <summary>
    ''' Get-or-create for a subset over the view template named ViewName, keyed by "Retención
    ''' Emitida: " followed by the name; for example "EmisorView" gives "Retención Emitida:
    ''' EmisorView". A new subset is created only when a template with that name has a positive Id;
    ''' otherwise Nothing is returned. The new subset uses GetOrCreateretencionesFilter and allows
    ''' multi-select but no new or edited rows.
    ''' </summary>
    Public Function GetOrCreateSubset(ByVal ViewName As String) As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim Entity As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing

        Dim subsetConfBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
        ' The lookup code and the code written at creation are built the same way, so a later call
        ' finds this subset. Changing one without the other would create a new subset on every
        ' call.
        Dim subSetConfInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subsetConfBAL.GetSubSetConfiguration("Retención Emitida: " & ViewName)
        If subSetConfInfo IsNot Nothing Then
            Entity = subSetConfInfo
        Else
            Dim templateBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName)
            Dim TemplateId As Integer = templateBAL.Id
            If TemplateId > 0 Then
                subSetConfInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                subSetConfInfo.Code = "Retención Emitida: " & ViewName
                subSetConfInfo.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.View
                subSetConfInfo.SourceId = TemplateId
                subSetConfInfo.Title = ViewName
                subSetConfInfo.DisplayEmailButton = False
                subSetConfInfo.DisplayExcelButton = True
                subSetConfInfo.DisplayPreviewButton = True
                subSetConfInfo.AllowNew = False
                subSetConfInfo.AllowEdit = False
                subSetConfInfo.ReadOnly = False
                ' The filter call may create the filter before this subset is saved.
                subSetConfInfo.FilterId = Me.GetOrCreateretencionesFilter
                subSetConfInfo.MultiSelect = True
                subSetConfInfo.Id = subsetConfBAL.Save(subSetConfInfo)
                Entity = subSetConfInfo
            End If
        End If
        Return Entity
    End Function


    ''' <summary>
    ''' Attaches lookup helps and bindings to header fields of the master template. CveRetenc gets
    ''' the TipoRetencion help plus a key binding, Serie gets the retenciones series help,
    ''' Nacionalidad gets the nationality help, and CveDescripción gets a non-key binding. Each
    ''' field is found by FieldName, section "E" and TemplateId, and is skipped if absent. Returns
    ''' True on every path that finishes; exceptions from the helpers propagate.
    ''' </summary>
    Public Function VerifyHelpInFields() As Boolean
        Dim BL As New CLS_TipoRetencion_BAL
        ' GetOrCreateHelp may create the help. Its Id is used here, and the same BL object
        ' supplies the binding tables further down.
        Dim HelpId As Integer = BL.GetOrCreateHelp()
        Dim FieldColl As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

        Dim BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(Me.m_bookName)

        'TipoRetencion
        Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.FieldName = "CveRetenc"
        field.SectionType = "E"c
        field.TemplateId = BookInfo.TemplateId
        ' FindBy takes a field object as a search example, and only the first match is changed.
        FieldColl = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
        If FieldColl IsNot Nothing Then
            If FieldColl.Count > 0 Then
                field = FieldColl(0)
                field.HelpId = HelpId
                field.Save()
            End If
        End If

        'Series de retenciones para serie
        Dim BL1 As New CLS_SerieBAL
        Dim idSerieRetenciones As Integer = BL1.GetOrCreateSeriesRetencionesHelp()

        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.FieldName = "Serie"
        field.SectionType = "E"c
        field.TemplateId = BookInfo.TemplateId
        FieldColl = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
        If FieldColl IsNot Nothing AndAlso FieldColl.Count > 0 Then
            field = FieldColl(0)
            field.HelpId = idSerieRetenciones
            field.Save()
        End If

        'Nacionalidad del receptor
        Dim BLN As New CLS_TipoNacionalidad_BAL
        Dim idHelpReceptorNacionalidad As Integer = BLN.GetOrCreateHelp()

        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.FieldName = "Nacionalidad"
        field.SectionType = "E"c
        field.TemplateId = BookInfo.TemplateId
        FieldColl = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
        If FieldColl IsNot Nothing AndAlso FieldColl.Count > 0 Then
            field = FieldColl(0)
            field.HelpId = idHelpReceptorNacionalidad
            field.Save()
        End If

        'CveRetenc
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' CveRetenc is looked up a second time so that its binding field, binding table and key
        ' flag are saved in a separate step after its HelpId.
        field.FieldName = "CveRetenc"
        field.SectionType = "E"c
        field.TemplateId = BookInfo.TemplateId
        FieldColl = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
        If FieldColl IsNot Nothing AndAlso FieldColl.Count > 0 Then
            field = FieldColl(0)
            field.BindingField = "CveRetenc"
            field.BindingTable = BL.GetBindingTable(field.BindingField)
            field.isKeyField = True
            field.Save()
        End If

        'CveDescripcion
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' CveDescripción is bound to the "CveDescrip" column of the TipoRetencion binding table
        ' and marked as not a key field.
        field.FieldName = "CveDescripción"
        field.SectionType = "E"c
        field.TemplateId = BookInfo.TemplateId
        FieldColl = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
        If FieldColl IsNot Nothing AndAlso FieldColl.Count > 0 Then
            field = FieldColl(0)
            field.BindingField = "CveDescrip"
            field.BindingTable = BL.GetBindingTable(field.BindingField)
            field.isKeyField = False
            field.Save()
        End If

        Return True
    End Function
#End Region

#Region "Business Process Triggers"
    ''' <summary>
    ''' Adds an "Emitir Retención" process button to the integrador's BookRecords details section,
    ''' unless a button with the same integrador, program, section and prompt already exists. An
    ''' IntegradorId of zero or less does nothing, and the return value is always True.
    ''' </summary>
    Public Function AddEmitirRetnecionButtonToIntegrador(ByVal IntegradorId As Integer) As Boolean
        Dim SourceFileName As String = String.Empty
        Dim IconGUID As Integer = 0
        If IntegradorId > 0 Then
            Dim ButtonBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim ButtonInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfo.IdConfiguracion = IntegradorId
            ButtonInfo.ProgramName = "BookRecords"
            ButtonInfo.ProgramSectionName = "Details"
            ButtonInfo.Prompt = "Emitir Retención"
            ' The duplicate check keys on the prompt text, so changing Prompt creates a second
            ' button on the next run instead of matching the first.
            Dim ButtonInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo) = ButtonBAL.FindBy(ButtonInfo)
            If ButtonInfoColl Is Nothing OrElse ButtonInfoColl.Count <= 0 Then
                ButtonInfo.IdConfiguracion = IntegradorId
                ButtonInfo.ProgramName = "BookRecords"
                ButtonInfo.ProgramSectionName = "Details"
                ButtonInfo.Prompt = "Emitir Retención"
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Book
                ButtonInfo.Description = "Emitir Retención de Pago Realizado"
                ButtonInfo.ExeFullPath = "Protected.exe"
                ButtonInfo.ExeParameters = "GeneraRetencionPago "
                ButtonInfo.OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Book
                ButtonInfo.Order = 1
                ButtonInfo.ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                ButtonInfo.UpdateAfterExecution = True
                ' The icon is a time-stamped copy of an embedded image. IconPath is set only if
                ' the file exists, but the upload below is called with SourceFileName either way.
                SourceFileName = Me.CopyEmbeddedImage("menu_emision.png")
                If Not String.IsNullOrEmpty(SourceFileName) AndAlso File.Exists(SourceFileName) Then
                    ButtonInfo.IconPath = SourceFileName
                End If
                IconGUID = ButtonBAL.Save(ButtonInfo)
                ' The Id returned by Save identifies the button whose icon is uploaded, tagged
                ' with the current user's initials.
                ButtonBAL.UploadIconImageFile(IconGUID, SourceFileName, PROCNASA.[GLOBAL].gUsuario.Iniciales)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Adds up to six buttons to the integrador's Instrumentos_Juridicos details section: print,
    ''' Excel report, XML export, PDF export, email and on-screen print. Each is created only when
    ''' no button with the same integrador, program, section and prompt exists, so rerunning adds
    ''' nothing new. An IntegradorId of zero or less does nothing, and the result is always True.
    ''' </summary>
    Public Function AddVisualizarRPTRetnecionButtonToSubset(ByVal IntegradorId As Integer) As Boolean
        Dim ProgramNameEnum As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName
        Dim ProgramSectionNameEnum As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName

        Dim SourceFileName As String = String.Empty
        Dim IconGUID As Integer = 0
        'Verificar impresion de la retencion
        If IntegradorId > 0 Then
            Dim ButtonBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim ButtonInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo
            ButtonInfo.IdConfiguracion = IntegradorId
            ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
            ' Program and section are stored as enum member names through ToString, so renaming an
            ' enum member changes the stored text and stops existing buttons from matching.
            ButtonInfo.ProgramName = ProgramNameEnum.ToString()
            ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
            ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
            ButtonInfo.Prompt = "Imprimir Retención"
            'buscar si ya tiene button
            Dim ButtonInfoColl As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo) = ButtonBAL.FindBy(ButtonInfo)
            If ButtonInfoColl Is Nothing OrElse ButtonInfoColl.Count <= 0 Then

                ButtonInfo.IdConfiguracion = IntegradorId
                ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
                ButtonInfo.ProgramName = ProgramNameEnum.ToString()
                ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
                ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
                ButtonInfo.Prompt = "Imprimir Retención"
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Book
                ButtonInfo.Description = "Emitir Retención PDF"
                ButtonInfo.ExeFullPath = "Protected.exe"
                ' ExeParameters is the argument text given to Protected.exe for this button.
                ButtonInfo.ExeParameters = "ImprimeRetencion"
                ButtonInfo.OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Book
                ButtonInfo.Order = 1
                ButtonInfo.ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                SourceFileName = Me.CopyEmbeddedImage("menu_emision.png")
                If Not String.IsNullOrEmpty(SourceFileName) Then
                    If File.Exists(SourceFileName) Then
                        ButtonInfo.IconPath = SourceFileName
                    End If
                End If
                IconGUID = ButtonBAL.Save(ButtonInfo)
                ButtonBAL.UploadIconImageFile(IconGUID, SourceFileName, PROCNASA.[GLOBAL].gUsuario.Iniciales)
            End If

            'Verificar la opcion excel
            ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
            ' A fresh ButtonInfo is used for each button, so values set for the previous button do
            ' not leak into the search example or into the new record.
            ButtonInfo.IdConfiguracion = IntegradorId
            ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
            ButtonInfo.ProgramName = ProgramNameEnum.ToString()
            ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
            ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
            ButtonInfo.Prompt = "Reporte Excel de Retenciones emitidas"
            ButtonInfoColl = ButtonBAL.FindBy(ButtonInfo)
            If ButtonInfoColl Is Nothing OrElse ButtonInfoColl.Count <= 0 Then

                ButtonInfo.IdConfiguracion = IntegradorId
                ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
                ButtonInfo.ProgramName = ProgramNameEnum.ToString()
                ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
                ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
                ButtonInfo.Prompt = "Reporte Excel de Retenciones emitidas"
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Book
                ButtonInfo.Description = "Imprimir RPT de Retención"
                ButtonInfo.ExeFullPath = "Protected.exe"
                ButtonInfo.ExeParameters = "ExportaReporteRetencionRPTAExcel"
                ButtonInfo.OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Book
                ButtonInfo.Order = 1
                ' The Excel, XML and PDF buttons are EVENT type, while the print, email and
                ' on-screen buttons are Process type.
                ButtonInfo.ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.EVENT

                SourceFileName = Me.CopyEmbeddedImage("17.png")
                If Not String.IsNullOrEmpty(SourceFileName) AndAlso File.Exists(SourceFileName) Then
                    ButtonInfo.IconPath = SourceFileName
                End If
                IconGUID = ButtonBAL.Save(ButtonInfo)
                ButtonBAL.UploadIconImageFile(IconGUID, SourceFileName, PROCNASA.[GLOBAL].gUsuario.Iniciales)

            End If

            'Verificar la opcion del Xml
            ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
            ButtonInfo.IdConfiguracion = IntegradorId
            ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
            ButtonInfo.ProgramName = ProgramNameEnum.ToString()
            ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
            ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
            ButtonInfo.Prompt = "Exportar XML Retención"
            ButtonInfoColl = ButtonBAL.FindBy(ButtonInfo)
            If ButtonInfoColl Is Nothing OrElse ButtonInfoColl.Count <= 0 Then

                ButtonInfo.IdConfiguracion = IntegradorId
                ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
                ButtonInfo.ProgramName = ProgramNameEnum.ToString()
                ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
                ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
                ButtonInfo.Prompt = "Exportar XML Retención"
                ' The XML export, PDF export, email and on-screen buttons are Document elements
                ' rather than Book, and they take Order 2, 3, 4 and 4.
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ButtonInfo.Description = "Exportar XML de Retención"
                ButtonInfo.ExeFullPath = "Protected.exe"
                ButtonInfo.ExeParameters = "ExportaXMLRetencion"
                ButtonInfo.OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ButtonInfo.Order = 2
                ButtonInfo.ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.EVENT
                SourceFileName = Me.CopyEmbeddedImage("semi_177.png")
                If Not String.IsNullOrEmpty(SourceFileName) AndAlso File.Exists(SourceFileName) Then
                    ButtonInfo.IconPath = SourceFileName
                End If
                IconGUID = ButtonBAL.Save(ButtonInfo)
                ButtonBAL.UploadIconImageFile(IconGUID, SourceFileName, PROCNASA.[GLOBAL].gUsuario.Iniciales)

            End If

            'Verificar la opcion del Pdf
            ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
            ButtonInfo.IdConfiguracion = IntegradorId
            ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
            ButtonInfo.ProgramName = ProgramNameEnum.ToString()
            ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
            ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
            ButtonInfo.Prompt = "Exportar PDF Retención"
            ButtonInfoColl = ButtonBAL.FindBy(ButtonInfo)
            If ButtonInfoColl Is Nothing OrElse ButtonInfoColl.Count <= 0 Then

                ButtonInfo.IdConfiguracion = IntegradorId
                ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
                ButtonInfo.ProgramName = ProgramNameEnum.ToString()
                ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
                ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
                ButtonInfo.Prompt = "Exportar PDF Retención"
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ButtonInfo.Description = "Exportar PDF de Retención"
                ButtonInfo.ExeFullPath = "Protected.exe"
                ButtonInfo.ExeParameters = "ExportaPDFRetencion"
                ButtonInfo.OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ButtonInfo.Order = 3
                ButtonInfo.ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.EVENT
                SourceFileName = Me.CopyEmbeddedImage("semi_178.png")
                If Not String.IsNullOrEmpty(SourceFileName) AndAlso File.Exists(SourceFileName) Then
                    ButtonInfo.IconPath = SourceFileName
                End If
                IconGUID = ButtonBAL.Save(ButtonInfo)
                ButtonBAL.UploadIconImageFile(IconGUID, SourceFileName, PROCNASA.[GLOBAL].gUsuario.Iniciales)

            End If

            'Verificar la opcion del correo electrónico
            ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
            ButtonInfo.IdConfiguracion = IntegradorId
            ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
            ButtonInfo.ProgramName = ProgramNameEnum.ToString()
            ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
            ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
            ButtonInfo.Prompt = "Enviar XmlyPdf"
            ButtonInfoColl = ButtonBAL.FindBy(ButtonInfo)
            If ButtonInfoColl Is Nothing OrElse ButtonInfoColl.Count <= 0 Then

                ButtonInfo.IdConfiguracion = IntegradorId
                ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
                ButtonInfo.ProgramName = ProgramNameEnum.ToString()
                ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
                ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
                ButtonInfo.Prompt = "Enviar XmlyPdf"
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ButtonInfo.Description = "Enviar XML y PDF de Retención por correo"
                ButtonInfo.ExeFullPath = "Protected.exe"
                ButtonInfo.ExeParameters = "EnviaRetencionCorreo"
                ButtonInfo.OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ButtonInfo.Order = 4
                ButtonInfo.ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                SourceFileName = Me.CopyEmbeddedImage("semi_172.png")
                If Not String.IsNullOrEmpty(SourceFileName) AndAlso File.Exists(SourceFileName) Then
                    ButtonInfo.IconPath = SourceFileName
                End If
                IconGUID = ButtonBAL.Save(ButtonInfo)
                ButtonBAL.UploadIconImageFile(IconGUID, SourceFileName, PROCNASA.[GLOBAL].gUsuario.Iniciales)

            End If

            'Verificar la opcion del pdf en pantalla
            ButtonInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo()
            ButtonInfo.IdConfiguracion = IntegradorId
            ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
            ButtonInfo.ProgramName = ProgramNameEnum.ToString()
            ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
            ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
            ButtonInfo.Prompt = "Imprimir XmlyPdf"
            ButtonInfoColl = ButtonBAL.FindBy(ButtonInfo)
            If ButtonInfoColl Is Nothing OrElse ButtonInfoColl.Count <= 0 Then

                ButtonInfo.IdConfiguracion = IntegradorId
                ProgramNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Instrumentos_Juridicos
                ButtonInfo.ProgramName = ProgramNameEnum.ToString()
                ProgramSectionNameEnum = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.Detalles
                ButtonInfo.ProgramSectionName = ProgramSectionNameEnum.ToString()
                ButtonInfo.Prompt = "Imprimir XmlyPdf"
                ButtonInfo.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ButtonInfo.Description = "Imprimir XML y PDF de Retención en Pantalla"
                ButtonInfo.ExeFullPath = "Protected.exe"
                ButtonInfo.ExeParameters = "ImprimeRetencionesPantalla"
                ButtonInfo.OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.Document
                ' This button shares Order 4 with the email button.
                ButtonInfo.Order = 4
                ButtonInfo.ProcessType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Process
                SourceFileName = Me.CopyEmbeddedImage("semi_173.png")
                If Not String.IsNullOrEmpty(SourceFileName) AndAlso File.Exists(SourceFileName) Then
                    ButtonInfo.IconPath = SourceFileName
                End If
                IconGUID = ButtonBAL.Save(ButtonInfo)
                ButtonBAL.UploadIconImageFile(IconGUID, SourceFileName, PROCNASA.[GLOBAL].gUsuario.Iniciales)

            End If

        End If
        Return True
    End Function

#End Region

#Region "Maintenance"
    ''' <summary>
    ''' Runs the table alteration through a new DAL that is created without assigning
    ''' ConnectionString.
    ''' </summary>
    Public Sub AlterREtencionesTable()
        Dim ExecteySP = New CLS_Retencion_DAL()
        ExecteySP.AlterRetencionesTable()
    End Sub

#End Region

#Region "Reports"
    ''' <summary>
    ''' Writes one of six embedded bitmaps into an IconImages folder under the startup path and
    ''' returns the file's full path, or empty text for an unknown name. The file name is the
    ''' description, an underscore and the current time formatted as ddMMyyyyHHmmss; for example
    ''' "17.png_" is followed by 14 digits, so ".png" sits before the timestamp. Two calls with the
    ''' same name in the same second write the same file.
    ''' </summary>
    Private Function CopyEmbeddedImage(ByVal description As String) As String
        Dim FileName As String
        Try
            Dim ImagesFolder As String = IO.Path.Combine(Application.StartupPath, "IconImages")
            Dim TempFileName = String.Format("{0}_{1}", description, Format(Now, "ddMMyyyyHHmmss"))
            FileName = IO.Path.Combine(ImagesFolder, TempFileName)
            ' Creates the folder on first use.
            If Not IO.Directory.Exists(ImagesFolder) Then
                IO.Directory.CreateDirectory(ImagesFolder)
            End If
            Dim Bmp As Bitmap = Nothing
            Select Case description
                Case "menu_emision.png"
                    Bmp = My.Resources.menu_emision
                Case "17.png"
                    Bmp = My.Resources._17
                Case "semi_177.png"
                    Bmp = My.Resources.semi_177
                Case "semi_178.png"
                    Bmp = My.Resources.semi_178
                Case "semi_172.png"
                    Bmp = My.Resources.semi_172
                Case "semi_173.png"
                    Bmp = My.Resources.semi_173
                Case Else
                    ' Unknown names return before any file is written, although the folder may
                    ' already have been created.
                    Return String.Empty
            End Select
            Bmp.Save(FileName)
            Return FileName

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the retención stored-procedure script, then returns the Id of the report named
    ''' "Documentos De Análisis de la Información Emitidos". When that report is missing, it is
    ''' created with an EXEC statement, one numeric year question and an attached icon.
    ''' SaveRetencionEmitidaReport looks up the same name, so whichever runs first defines the
    ''' report's SQL, and the other returns that Id unchanged.
    ''' </summary>
    Public Function SaveReportRetencion() As Integer
        Try
            Dim ReportInfoId As Integer = 0
            Dim ExecuteSP As New CLS_Retencion_DAL()
            ExecuteSP.ExecuteScript_SP_Retencion()
            ' Resolves to EXEC SP_INTEGRATION_R_CIEC 'Año'; the quoted name is what the report
            ' question below refers to.
            Dim SpSecFac As String = String.Format("EXEC {0} '{1}'", "SP_INTEGRATION_R_CIEC", "Año")
            Dim BL = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = BL.GetReport("Documentos De Análisis de la Información Emitidos")
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                With ReportInfo
                    .Name = "Documentos De Análisis de la Información Emitidos"
                    .Description = "Reporte que contiene todas las facturas emitidas"
                    .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL_Statement_Unic
                    .SQLStatement = SpSecFac
                End With
                'Campos que me van a servir para configurar los parametros
                Dim ReportQuestiones As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                ' The question's FilterName is the same Año that appears quoted in the EXEC text.
                ' FieldType "N" and CompareOperator "E" are passed to the report BAL as given.
                Dim FechasQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                    .FilterName = "Año", 'Este tiene que ser un nombre del script
                    .FilterPrompt = "Indique el Año",
                    .FieldType = "N",
                    .CompareOperator = "E"}
                ReportQuestiones.Add(FechasQuestion)
                ' The value returned by Save is used only when ReportInfo.Id is still not positive
                ' after saving; otherwise the Id set on the object wins.
                ReportInfoId = BL.Save(ReportInfo, ReportQuestiones)
                If ReportInfo.Id > 0 Then
                    ReportInfoId = ReportInfo.Id
                Else
                    ReportInfoId = ReportInfoId
                End If
                ReportInfo = Nothing
                'Agregar el icono
                Dim GoodIconBinary_178 As Byte() = My.Resources.semi_PCK_63_100X100
                ' The icon is attached under ProgramSec "Reportes de Análisis de la info" with the
                ' new report's Id, so it is linked to that report.
                Dim ImagenesBL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                Dim ImagenesInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With {
                    .ProgramSec = "Reportes de Análisis de la info",
                    .IdSec = ReportInfoId,
                    .AttachDate = Now,
                    .FileName = "menurpts.png",
                    .FileData = GoodIconBinary_178}
                ImagenesBL.Save(ImagenesInfo)
            Else
                ReportInfoId = ReportInfo.Id
            End If
            Return ReportInfoId

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Same get-or-create as SaveReportRetencion for the same report name. Here the SQL comes from
    ''' CLS_Retencion_DAL.getRetencionEmitidaScript using this object's connection string, no script
    ''' is executed first, and the attached icon differs.
    ''' </summary>
    Public Function SaveRetencionEmitidaReport() As Integer
        Try
            Dim ReportInfoId As Integer = 0
            Dim SpSecFac As String = CLS_Retencion_DAL.getRetencionEmitidaScript(ConnectionString)
            Dim BL = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim ReportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = BL.GetReport("Documentos De Análisis de la Información Emitidos")
            If ReportInfo Is Nothing OrElse ReportInfo.Id <= 0 Then
                ReportInfo = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                With ReportInfo
                    .Name = "Documentos De Análisis de la Información Emitidos"
                    .Description = "Reporte que contiene todas las Retenciones Emitidas"
                    .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL_Statement_Unic
                    .SQLStatement = SpSecFac
                End With
                'Campos que me van a servir para configurar los parametros
                Dim ReportQuestiones As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
                ' The year question is the same as in SaveReportRetencion, so the script returned
                ' by the DAL must use a parameter named Año for the prompt to apply.
                Dim FechasQuestion As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo With {
                    .FilterName = "Año", 'Este tiene que ser un nombre del script
                    .FilterPrompt = "Indique el Año",
                    .FieldType = "N",
                    .CompareOperator = "E"}
                ReportQuestiones.Add(FechasQuestion)
                ReportInfoId = BL.Save(ReportInfo, ReportQuestiones)
                If ReportInfo.Id > 0 Then
                    ReportInfoId = ReportInfo.Id
                Else
                    ReportInfoId = ReportInfoId
                End If
                ReportInfo = Nothing
                'Agregar el icono
                Dim GoodIconBinary_178 As Byte() = My.Resources.afont_accion_178_100x100
                Dim ImagenesBL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                Dim ImagenesInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With {
                    .ProgramSec = "Reportes de Análisis de la info",
                    .IdSec = ReportInfoId,
                    .AttachDate = Now,
                    .FileName = "menurpts.png",
                    .FileData = GoodIconBinary_178}
                ImagenesBL.Save(ImagenesInfo)
            Else
                ReportInfoId = ReportInfo.Id
            End If
            Return ReportInfoId

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Carga el Comprobante desde su representación en formato XML de la base de datos
    ''' </summary>
    ''' <param name="folio">Folio interno del XML que se desea cargar</param>
    ''' <returns>El Comprobante cargado</returns>
    Public Function GetComprobanteXML(ByVal folio As Integer) As CLS_ComprobanteInfo
        ' Loads the record through GetRetencion and wraps only its XML text. Returns Nothing when
        ' the stored XML is DBNull or empty, such as for a record that was never stamped.
        Dim Retencion As CFDLib.Entities.Retenciones.RetencionesEntity = Me.GetRetencion(folio)
        Dim ret As CLS_ComprobanteInfo = Nothing
        If Not String.IsNullOrEmpty(Retencion.Retenciones.XML) Then
            ret = New CLS_ComprobanteInfo With {.CFDXML = Retencion.Retenciones.XML}
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Writes the record's stored XML to folder under the name Serie, then folio, then "-", then
    ''' FilterResources.Filter_XMLFiles, then ".xml". For example, Serie "R" and folio 12 give
    ''' "R12-" followed by that resource text and ".xml". LoadXml throws when the record has no XML
    ''' text, and Save replaces any existing file with the same name.
    ''' </summary>
    Public Sub ExportToXML(ByVal folio As Integer, ByVal folder As String)
        Dim Retencion As CFDLib.Entities.Retenciones.RetencionesEntity = Me.GetRetencion(folio)
        Dim xml As XmlDocument = New XmlDocument()
        ' With XmlResolver set to Nothing, external references in the stored text are not resolved
        ' while loading.
        xml.XmlResolver = Nothing
        xml.LoadXml(Retencion.Retenciones.XML)
        Dim NombreArchivo As String = String.Format("{0}{1}-{2}.xml", Retencion.Retenciones.Serie, folio, FilterResources.Filter_XMLFiles)

        Dim ArchivoCompleto As String = IO.Path.Combine(folder, NombreArchivo)
        xml.Save(ArchivoCompleto)
    End Sub


    ''' <summary>
    ''' Builds the header ("E") field layout for the book's template. Visible capture fields sit on
    ''' the left, the totals form a column at X 416, the receptor fields sit near X 714 to 774, and
    ''' hidden technical fields are parked at X 1000. GetRetencion reads columns with these
    ''' FieldNames, and GetOrCreateView and VerifyHelpInFields look them up by name, so renaming a
    ''' field here requires the same rename there.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Dim FieldColl As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
        Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Dim BL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim EntityBookId As Integer = BL.GetBookId("Facturas Recibidas")

        'CveRetenc
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' TabIndex values rise mostly in steps of four down the form, from 0 on Serie to 116 on
        ' Id.
        field.Coord_X = 36
        field.Coord_Y = 55
        field.Description = "CveRetenc"
        field.FieldName = "CveRetenc"
        field.FieldType = "S"
        field.Documentation = "Clave de Retención"
        field.Hide = False
        field.Length = 50
        field.isMandatory = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 4
        field.Width = 112
        ' CveRetenc is flagged as a key field here, as VerifyHelpInFields later does again when it
        ' attaches the binding.
        field.isKeyField = True
        FieldColl.Add(field)

        'CveDescripción
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 320
        field.Coord_Y = 55
        field.Description = "Descripción"
        field.FieldName = "CveDescripción"
        field.FieldType = "S"
        field.Documentation = "Descripción"
        field.Hide = False
        field.Read_Only = True
        field.SectionType = "E"c
        field.TabIndex = 8
        field.Length = 200
        field.Width = 412
        FieldColl.Add(field)

        'DescRetenc
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 36
        field.Coord_Y = 84
        field.Description = "Desc Retenc"
        field.FieldName = "DescRetenc"
        field.FieldType = "S"
        field.Documentation = "Descripción"
        field.Hide = False
        field.Length = 100
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 12
        field.Width = 400
        FieldColl.Add(field)

        'CURPE
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 36
        field.Coord_Y = 106
        field.Description = "Nombre del Emisor"
        field.FieldName = "CURPE"
        field.FieldType = "S"
        field.Documentation = "Nombre del Emisor"
        field.Hide = False
        field.Length = 50
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 16
        field.Width = 400
        FieldColl.Add(field)

        'Nacionalidad
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 765
        field.Coord_Y = 83
        field.Description = "Nacionalidad"
        field.FieldName = "Nacionalidad"
        field.FieldType = "S"
        field.Documentation = "Nacionalidad"
        field.Hide = False
        field.Length = 112
        field.Read_Only = False
        field.isMandatory = True
        field.SectionType = "E"c
        field.TabIndex = 48
        field.Width = 112
        FieldColl.Add(field)

        'RFCRecep
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 774
        field.Coord_Y = 111
        field.Description = "RFC"
        field.FieldName = "RFCRecep"
        field.FieldType = "S"
        field.Documentation = "RFC del Receptor."
        field.Hide = False
        field.isMandatory = False
        field.Length = 100
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 52
        field.Width = 212
        FieldColl.Add(field)

        'NomDenRazSocR
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 765
        field.Coord_Y = 134
        field.Description = "Nom.Denominacion de Razon Soc."
        field.FieldName = "NomDenRazSocR"
        field.FieldType = "S"
        field.Documentation = "Razón Social Receptor."
        field.Hide = False
        field.Length = 100
        field.Read_Only = False
        field.isMandatory = True
        field.SectionType = "E"c
        field.TabIndex = 56
        field.Width = 300
        FieldColl.Add(field)

        'CURPR
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 774
        field.Coord_Y = 156
        field.Description = "CURPR"
        field.FieldName = "CURPR"
        field.FieldType = "S"
        field.Documentation = "Clave Unica de Registro de Población."
        field.Hide = False
        field.Length = 50
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 60
        field.Width = 112
        FieldColl.Add(field)

        'NumRegIdTrib
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 714
        field.Coord_Y = 187
        field.Description = "Num.Reg Id Fiscal"
        field.FieldName = "NumRegIdTrib"
        field.FieldType = "S"
        field.Documentation = "Número de Registro de Id Fiscal"
        field.Hide = False
        field.Length = 20
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 64
        field.Width = 112
        FieldColl.Add(field)

        'EMAIL
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 714
        field.Coord_Y = 210
        field.Description = "e-Mail Cuenta"
        field.FieldName = "eMail"
        field.FieldType = "S"
        field.Documentation = "Correo electrónico"
        field.Hide = False
        field.Length = 100
        field.IsEmail = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 65
        field.Width = 212
        FieldColl.Add(field)

        'Mes inicial
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 30
        field.Coord_Y = 128
        field.Description = "Del Ejercicio"
        field.FieldName = "MesIni"
        field.FieldType = "N"
        field.Documentation = "Del Ejercicio"
        field.Hide = False
        field.Length = 50
        field.Letter = "R"
        field.Read_Only = False
        field.isMandatory = True
        field.SectionType = "E"c
        field.TabIndex = 20
        field.Width = 112
        field.Validation = "1=2018"
        FieldColl.Add(field)

        'Mes final
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 30
        field.Coord_Y = 150
        field.Description = "Al Ejercicio"
        field.FieldName = "MesFin"
        field.FieldType = "N"
        field.Documentation = "Al Ejercicio"
        field.Hide = False
        field.Length = 24
        field.isMandatory = True
        field.Letter = "P"
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 24
        field.Width = 112
        field.Validation = "1=2020"
        FieldColl.Add(field)

        'Ejercicio
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 30
        field.Coord_Y = 176
        field.Description = "Ejerc"
        field.FieldName = "Ejerc"
        field.FieldType = "N"
        field.Documentation = "EJControlerc"
        field.Hide = False
        field.isMandatory = True
        field.Length = 50
        field.Letter = "W"
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 28
        field.Width = 112
        field.Validation = "1=2020"
        FieldColl.Add(field)

        'A partir de aqui son los totales
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 416
        field.Coord_Y = 128
        field.Description = "Monto Total Exent"
        ' Description and FieldName do not always agree; for example "Monto Total Exent" labels
        ' MontoTotOperacion. Go by FieldName, which is what GetRetencion reads.
        field.FieldName = "MontoTotOperacion"
        field.FieldType = "N"
        field.Documentation = "Monto Total de operaciones con el monto total del Timbre Fiscal Digital."
        field.Hide = False
        field.Length = 50
        field.Letter = "B"
        field.isMandatory = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 32
        field.Width = 112
        ' All four totals use the same display format, ending in two decimal places.
        field.DisplayFormat = "################################.00"
        FieldColl.Add(field)

        'MontoTotGrav
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 416
        field.Coord_Y = 150
        field.Description = "Monto Total RGav"
        field.FieldName = "MontoTotGrav"
        field.FieldType = "N"
        field.Documentation = "Monto Total Grav"
        field.Hide = False
        field.Length = 50
        field.isMandatory = True
        field.Letter = "C"
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 36
        field.Width = 112
        field.DisplayFormat = "################################.00"
        FieldColl.Add(field)

        'MontoTotExent
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 416
        field.Coord_Y = 176
        field.Description = "Monto Total de la Retencion"
        field.FieldName = "MontoTotExent"
        field.FieldType = "N"
        field.Documentation = "Monto Total de la Retener"
        field.Hide = False
        field.Length = 50
        field.Letter = "E"
        field.isMandatory = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 40
        field.Width = 112
        field.DisplayFormat = "################################.00"
        FieldColl.Add(field)

        'MontTotRet
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 416
        field.Coord_Y = 198
        field.Description = "Monto Total de Retenciones"
        field.FieldName = "MontTotRet"
        field.FieldType = "N"
        field.Documentation = "Monto Total de Retenciones"
        field.Hide = False
        field.Length = 50
        field.Letter = "H"
        field.isMandatory = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 44
        field.Width = 112
        field.DisplayFormat = "################################.00"
        FieldColl.Add(field)

        'Campos ocultos
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' Hidden technical fields use X 1000 and Hide True. Their Descriptions do not always name
        ' the value they hold, so only FieldName identifies them.
        field.Coord_X = 1000
        field.Coord_Y = 5
        field.Description = "Tipo"
        field.FieldName = "CveRetenc"
        field.FieldType = "E"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 68
        field.Width = 112
        FieldColl.Add(field)

        'UUID
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 25
        field.Description = "RFC Emisor"
        field.FieldName = "UUID"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 72
        field.Width = 112
        FieldColl.Add(field)

        'IsGenerated
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 45
        field.Description = "Serie"
        field.FieldName = "IsGenerated"
        field.FieldType = "ExtTabl"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 76
        field.Width = 112
        FieldColl.Add(field)

        'IsCancelled
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 65
        field.Description = "Cve Retencion"
        field.FieldName = "IsCancelled"
        field.FieldType = "ExtTabl"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 80
        field.Width = 112
        FieldColl.Add(field)

        'FechaExp
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 85
        field.Description = "Fecha de Expedición"
        field.FieldName = "FechaExp"
        field.FieldType = "E"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 84
        field.Width = 112
        FieldColl.Add(field)

        'Serie
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' Serie has TabIndex 0 and is the first visible mandatory field. Its Description reads
        ' "Folio Interno", while FolioInt itself is hidden.
        field.Coord_X = 36
        field.Coord_Y = 25
        field.Description = "Folio Interno"
        field.FieldName = "Serie"
        field.FieldType = "S"
        field.Hide = False
        field.isMandatory = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 0
        field.Width = 112
        FieldColl.Add(field)

        'FolioInt
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 125
        field.Description = "Folio Interno"
        ' FolioInt is hidden and stored as text, which is why CreateCfdWithLorvavexLibrary2
        ' converts it with CDbl and CInt.
        field.FieldName = "FolioInt"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 88
        field.Width = 112
        FieldColl.Add(field)

        'XML
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        ' XML, Cert, NumCert, Sello, SelloSAT and CertificadoSAT hold the signed document and the
        ' stamp data written back after issuing; all of them are hidden from the form.
        field.Coord_X = 1000
        field.Coord_Y = 145
        field.Description = "XML"
        field.FieldName = "XML"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 92
        field.Width = 112
        FieldColl.Add(field)

        'Cert
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 165
        field.Description = "Cert"
        field.FieldName = "Cert"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 96
        field.Width = 112
        FieldColl.Add(field)

        'NumCert
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 165
        field.Description = "Num. Cert."
        field.FieldName = "NumCert"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 100
        field.Width = 112
        FieldColl.Add(field)

        'Sello
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 185
        field.Description = "Sello"
        field.FieldName = "Sello"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 104
        field.Width = 112
        FieldColl.Add(field)

        'SelloSAT
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 205
        field.Description = "XML"
        field.FieldName = "SelloSAT"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 100
        field.TabIndex = 108
        field.Width = 112
        FieldColl.Add(field)

        'CertificadoSAT
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 225
        field.Description = "Certificado SAT"
        field.FieldName = "CertificadoSAT"
        field.FieldType = "S"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.Length = 30
        field.TabIndex = 112
        field.Width = 112
        FieldColl.Add(field)

        'Id
        field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        field.Coord_X = 1000
        field.Coord_Y = 145
        field.Description = "Id"
        field.FieldName = "Id"
        field.FieldType = "E"
        field.Hide = True
        field.Read_Only = False
        field.SectionType = "E"c
        field.TabIndex = 116
        field.Width = 112
        FieldColl.Add(field)

        Return FieldColl
    End Function


    ''' <summary>
    ''' Describes the retenciones book for registration: a book named m_bookName with a header table
    ''' of the same name, folios starting at 1, the last user taken from the current login, and a
    ''' template carrying GetTemplateFieldCollection's fields and m_Version. assamblyName and the
    ''' user-library folder constant are passed to CLS_BookStructure. Errors are rethrown wrapped
    ''' with "Error al definir la estructura".
    ''' </summary>
    Public Function GetBookStructure(ByVal assamblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim result As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

        Try
            Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

            BookInfo.ActualFolio = 1
            BookInfo.InitialFolio = 1
            ' PROCNASA.GLOBAL.gUsuario must be set before this runs, because its Login is read
            ' here.
            BookInfo.LastUser = PROCNASA.[GLOBAL].gUsuario.Login
            BookInfo.Description = "Retenciones emitidas"
            BookInfo.HeaderTableName = m_bookName
            BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Libro_Registrado
            BookInfo.Name = m_bookName

            Dim TemplateInfo As New CoreFoundation.eBook.BusinessLayer.CLS_Template()

            'estructura para templates
            TemplateInfo.Description = m_bookName
            TemplateInfo.Fields = Me.GetTemplateFieldCollection()
            TemplateInfo.Version = m_Version
            result = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(assamblyName, BookInfo, CoreFoundation.eBook.BusinessLayer.CLS_BookStructure.UserLibrary_Folder, TemplateInfo)

        Catch ex As Exception
            Throw New Exception(String.Format("Error al definir la estructura: {0}", ex.Message), ex)
        End Try
        Return result
    End Function

End Class
End Namespace
