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
    ''' <summary>
    ''' <para>Obtiene el complemento de comercio exterior de una factura.</para>
    ''' <para>No se considera en consulta el estatus ya que se buscará cualquier complemento, sin importar el estatus infoV33.</para>
    ''' </summary>
    ''' <param name="OperationId">Operation Id.</param>
    ''' <param name="OperationBookId">Operation Book Id.</param>
    ''' <returns>Lista de Complementos de Comercio Exterior.</returns>
    ''' <remarks></remarks>
    Public Function GetComplementoComercioExterior(ByVal OperationId As Integer, ByVal OperationBookId As Integer) As List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity)

        ' Returns Nothing when OperationId is zero or negative, or when no complement rows
        ' exist; otherwise one entity per row, in the order the DAO returns them. Any failure
        ' reaches the caller as a plain Exception whose message starts with the method name;
        ' the original exception type is not carried.
        Try

            Dim ComplementoCE As List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity) = Nothing

            'Consulta CE
            If OperationId > 0 Then

                Dim DAO As New CLS_ComercioExteriorDAO With {
                    .ConnectionString = ConnectionString
                }

                ' The DAO takes the book id first and the operation id second, the reverse of
                ' this method's parameter order.
                Dim ComplementosCE As List(Of CLS_ComercioExteriorInfo) = DAO.GetComplementoByOperationId(OperationBookId, OperationId)

                ' A null result and an empty list both end in Nothing, never an empty list, so
                ' callers must treat Nothing as "no complement".
                If ComplementosCE IsNot Nothing AndAlso ComplementosCE.Count > 0 Then

                    ComplementoCE = New List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity)

                    For Each ComplementoLoop As CLS_ComercioExteriorInfo In ComplementosCE

                        Dim CE As New CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity
                        CE.Version = ComplementoLoop.Version
                        CE.MotivoTraslado = ComplementoLoop.MotivoTraslado
                        CE.TipoOperacion = ComplementoLoop.TipoOperacion
                        CE.ClaveDePedimento = ComplementoLoop.ClaveDePedimento
                        ' Only the optional columns are checked for DBNull; when one is null
                        ' the target property keeps whatever value the new entity was
                        ' constructed with. The other fields are copied as they come.
                        If Not IsDBNull(ComplementoLoop.CertificadoOrigen) Then
                            CE.CertificadoOrigen = ComplementoLoop.CertificadoOrigen
                        End If
                        CE.NumCertificadoOrigen = ComplementoLoop.NumCertificadoOrigen
                        CE.NumeroExportadorConfiable = ComplementoLoop.NumeroExportadorConfiable
                        CE.Incoterm = ComplementoLoop.Incoterm
                        If Not IsDBNull(ComplementoLoop.Subdivision) Then
                            CE.Subdivision = ComplementoLoop.Subdivision
                        End If
                        CE.Observaciones = ComplementoLoop.Observaciones
                        If Not IsDBNull(ComplementoLoop.TipoCambioUSD) Then
                            CE.TipoCambioUSD = ComplementoLoop.TipoCambioUSD
                        End If
                        If Not IsDBNull(ComplementoLoop.TotalUSD) Then
                            CE.TotalUSD = ComplementoLoop.TotalUSD
                        End If

                        'Emisor
                        CE.Emisor = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Emisor()
                        ' Emisor and its Domicilio on the source row are read without null
                        ' checks. The same holds for Propietario, Receptor, Destinatario and
                        ' their addresses, so each row must carry all of them or the copy
                        ' fails into the catch below.
                        CE.Emisor.Curp = ComplementoLoop.Emisor.Curp

                        'Domicilio del emisor
                        CE.Emisor.Domicilio = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Domicilio()
                        CE.Emisor.Domicilio.Calle = ComplementoLoop.Emisor.Domicilio.Calle
                        CE.Emisor.Domicilio.NumeroExterior = ComplementoLoop.Emisor.Domicilio.NumeroExterior
                        CE.Emisor.Domicilio.NumeroInterior = ComplementoLoop.Emisor.Domicilio.NumeroInterior
                        CE.Emisor.Domicilio.Colonia = ComplementoLoop.Emisor.Domicilio.Colonia
                        CE.Emisor.Domicilio.Localidad = ComplementoLoop.Emisor.Domicilio.Localidad
                        CE.Emisor.Domicilio.Referencia = ComplementoLoop.Emisor.Domicilio.Referencia
                        CE.Emisor.Domicilio.Municipio = ComplementoLoop.Emisor.Domicilio.Municipio
                        CE.Emisor.Domicilio.Estado = ComplementoLoop.Emisor.Domicilio.Estado
                        CE.Emisor.Domicilio.Pais = ComplementoLoop.Emisor.Domicilio.Pais
                        CE.Emisor.Domicilio.CodigoPostal = ComplementoLoop.Emisor.Domicilio.CodigoPostal

                        'PROPIETARIO
                        CE.Propietario = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Propietario()
                        ' The property names differ here: the source NumRegIdTrib goes to
                        ' PropietarioNumRegIdTrib.
                        CE.Propietario.PropietarioNumRegIdTrib = ComplementoLoop.Propietario.NumRegIdTrib
                        CE.Propietario.ResidenciaFiscal = ComplementoLoop.Propietario.ResidenciaFiscal

                        'Receptor
                        CE.Receptor = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Receptor()
                        CE.Receptor.Curp = ComplementoLoop.Receptor.Curp
                        CE.Receptor.NumRegIdTrib = ComplementoLoop.Receptor.NumRegIdTrib

                        'Domicilio del Receptor.. Origen
                        CE.Receptor.Domicilio = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Domicilio()
                        CE.Receptor.Domicilio.Calle = ComplementoLoop.Receptor.Domicilio.Calle
                        CE.Receptor.Domicilio.NumeroExterior = ComplementoLoop.Receptor.Domicilio.NumeroExterior
                        CE.Receptor.Domicilio.NumeroInterior = ComplementoLoop.Receptor.Domicilio.NumeroInterior
                        CE.Receptor.Domicilio.Colonia = ComplementoLoop.Receptor.Domicilio.Colonia
                        CE.Receptor.Domicilio.Localidad = ComplementoLoop.Receptor.Domicilio.Localidad
                        CE.Receptor.Domicilio.Referencia = ComplementoLoop.Receptor.Domicilio.Referencia
                        CE.Receptor.Domicilio.Municipio = ComplementoLoop.Receptor.Domicilio.Municipio
                        CE.Receptor.Domicilio.Estado = ComplementoLoop.Receptor.Domicilio.Estado
                        CE.Receptor.Domicilio.Pais = ComplementoLoop.Receptor.Domicilio.Pais
                        CE.Receptor.Domicilio.CodigoPostal = ComplementoLoop.Receptor.Domicilio.CodigoPostal

                        'Destinatario
                        CE.Destinatario = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Destinatario()
                        CE.Destinatario.NumRegIdTrib = ComplementoLoop.Destinatario.NumRegIdTrib
                        CE.Destinatario.Rfc = ComplementoLoop.Destinatario.Rfc
                        CE.Destinatario.Curp = ComplementoLoop.Destinatario.Curp
                        CE.Destinatario.Nombre = ComplementoLoop.Destinatario.Nombre

                        CE.Destinatario.Domicilio = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Domicilio()
                        CE.Destinatario.Domicilio.Calle = ComplementoLoop.Destinatario.Domicilio.Calle
                        CE.Destinatario.Domicilio.NumeroExterior = ComplementoLoop.Destinatario.Domicilio.NumeroExterior
                        CE.Destinatario.Domicilio.NumeroInterior = ComplementoLoop.Destinatario.Domicilio.NumeroInterior
                        CE.Destinatario.Domicilio.Colonia = ComplementoLoop.Destinatario.Domicilio.Colonia
                        CE.Destinatario.Domicilio.Localidad = ComplementoLoop.Destinatario.Domicilio.Localidad
                        CE.Destinatario.Domicilio.Referencia = ComplementoLoop.Destinatario.Domicilio.Referencia
                        CE.Destinatario.Domicilio.Municipio = ComplementoLoop.Destinatario.Domicilio.Municipio
                        CE.Destinatario.Domicilio.Estado = ComplementoLoop.Destinatario.Domicilio.Estado
                        CE.Destinatario.Domicilio.Pais = ComplementoLoop.Destinatario.Domicilio.Pais
                        CE.Destinatario.Domicilio.CodigoPostal = ComplementoLoop.Destinatario.Domicilio.CodigoPostal

                        'Mercancias
                        CE.Mercancias = New List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia)
                        ' Mercancias must be a list, even an empty one; an empty source gives
                        ' an empty target list, not Nothing.
                        For Each MercanciaLoop As CLS_Mercancia In ComplementoLoop.Mercancias

                            Dim MerLoop As New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia
                            MerLoop.NoIdentificacion = MercanciaLoop.NoIdentificacion
                            MerLoop.FraccionArancelaria = MercanciaLoop.FraccionArancelaria
                            ' CantidadAduana, ValorUnitarioAduana and ValorDolares keep the
                            ' target defaults when the column is DBNull.
                            If Not IsDBNull(MercanciaLoop.CantidadAduana) Then
                                MerLoop.CantidadAduana = MercanciaLoop.CantidadAduana
                            End If
                            MerLoop.UnidadAduana = MercanciaLoop.UnidadAduana
                            If Not IsDBNull(MercanciaLoop.ValorUnitarioAduana) Then
                                MerLoop.ValorUnitarioAduana = MercanciaLoop.ValorUnitarioAduana
                            End If

                            If Not IsDBNull(MercanciaLoop.ValorDolares) Then
                                MerLoop.ValorDolares = MercanciaLoop.ValorDolares
                            End If

                            'DescripcionesEspecificas
                            MerLoop.DescripcionesEspecificas = New List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica)
                            ' DescripcionesEspecificas follows the same rule: an empty list is
                            ' copied as empty, and a missing list stops the whole copy.
                            For Each DescripEspLoop As CLS_DescripcionEspecifica In MercanciaLoop.DescripcionesEspecificas
                                Dim De As New CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica
                                De.Marca = DescripEspLoop.Marca
                                De.Modelo = DescripEspLoop.Modelo
                                De.SubModelo = DescripEspLoop.SubModelo
                                De.NumeroSerie = DescripEspLoop.NumeroSerie
                                MerLoop.DescripcionesEspecificas.Add(De)
                            Next

                            CE.Mercancias.Add(MerLoop)
                        Next

                        ComplementoCE.Add(CE)

                    Next

                    ' The only non-Nothing return; every other path falls through to the final
                    ' Return Nothing.
                    Return ComplementoCE

                End If

            End If

        Catch ex As Exception
            Throw New Exception("GetComplementoComercioExterior: " & ex.Message)
        End Try

        Return Nothing

    End Function
#End Region

#Region "Complemento Instituto Nacional Electoral (INE)"
    ''' <summary>
    ''' <para>Obtiene el complemento del Instituto Nacional Electoral (INE) de una factura.</para>
    ''' <para>No se considera en consulta el estatus ya que se buscará cualquier complemento, sin importar el estatus infoV33.</para>
    ''' </summary>
    ''' <param name="OperationId">Operation Id.</param>
    ''' <param name="OperationBookId">Operation Book Id.</param>
    ''' <returns>Lista de Complementos INE.</returns>
    ''' <remarks></remarks>
    Public Function GetComplementoINE(ByVal OperationId As Integer, ByVal OperationBookId As Integer) As List(Of CFDLib.Entities.INEConstruccion.CLS_INEEntity)

        ' Same contract as the foreign-trade reader: Nothing for a non-positive OperationId or
        ' no rows, one entity per row otherwise, and failures rethrown as a plain Exception
        ' prefixed with the method name.
        Try

            Dim ComplementoINE As List(Of CFDLib.Entities.INEConstruccion.CLS_INEEntity) = Nothing

            'Consulta INE
            If OperationId > 0 Then

                Dim DAO As New CLS_INEDAO With {
                    .ConnectionString = ConnectionString
                }

                ' Book id first, operation id second, as in the foreign-trade DAO.
                Dim ComplementosINE As List(Of CLS_INEInfo) = DAO.GetComplementoByOperationId(OperationBookId, OperationId)

                If ComplementosINE IsNot Nothing AndAlso ComplementosINE.Count > 0 Then

                    ComplementoINE = New List(Of CFDLib.Entities.INEConstruccion.CLS_INEEntity)

                    For Each ComplementoLoop As CLS_INEInfo In ComplementosINE

                        Dim xINE As New CFDLib.Entities.INEConstruccion.CLS_INEEntity
                        xINE.Version = ComplementoLoop.Version
                        xINE.TipoProceso = ComplementoLoop.TipoProceso
                        xINE.TipoComite = ComplementoLoop.TipoComite
                        ' IdContabilidad exists both on the complement and on each
                        ' Contabilidad entry. Each level is copied only when it is not DBNull.
                        If Not IsDBNull(ComplementoLoop.IdContabilidad) Then
                            xINE.IdContabilidad = ComplementoLoop.IdContabilidad
                        End If

                        xINE.Entidad = New List(Of CFDLib.Entities.INEConstruccion.CLS_Entidad)
                        ' Entidad, and Contabilidad inside each entity, are iterated without
                        ' null checks; empty lists are copied as empty.
                        For Each EntidadLoop As CLS_Entidad In ComplementoLoop.Entidad

                            Dim EntidadINE As New CFDLib.Entities.INEConstruccion.CLS_Entidad
                            EntidadINE.ClaveEntidad = EntidadLoop.ClaveEntidad
                            EntidadINE.Ambito = EntidadLoop.Ambito

                            EntidadINE.Contabilidad = New List(Of CFDLib.Entities.INEConstruccion.CLS_Contabilidad)
                            For Each ContabilidadLoop As CLS_Contabilidad In EntidadLoop.Contabilidad
                                Dim ContabilidadEntity As New CFDLib.Entities.INEConstruccion.CLS_Contabilidad
                                If Not IsDBNull(ContabilidadLoop.IdContabilidad) Then
                                    ContabilidadEntity.IdContabilidad = ContabilidadLoop.IdContabilidad
                                End If
                                ' The entry is added even when its IdContabilidad was DBNull,
                                ' so the target keeps as many Contabilidad items as the
                                ' source.
                                EntidadINE.Contabilidad.Add(ContabilidadEntity)
                            Next
                            xINE.Entidad.Add(EntidadINE)
                        Next

                        ComplementoINE.Add(xINE)
                    Next

                    Return ComplementoINE

                End If

            End If

        Catch ex As Exception
            Throw New Exception("GetComplementoINE: " & ex.Message)


        End Try

        Return Nothing

    End Function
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
        ' Builds and seals a payment-receipt (Recepción de Pagos) CFDI. With no As clause the
        ' declared return type is Object; the only value returned is a CLS_ComprobanteInfo.
        ' AddendaText holds an addenda failure message, because addenda errors do not stop
        ' generation.
        Dim AddendaText As String = String.Empty
        'Para la transaccion sin conectar
        Dim oOperacionBAL As New CLS_OperacionBAL
        ' Every failure below is logged as FISCAL and rethrown with the prefix
        ' CreateCfdWithLORVAVEXLibrary2, so callers never see the original exception type.
        Try
            Dim iComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL()
            Dim cfdi_ComprobanteInfo As CLS_ComprobanteInfo = Nothing
            ' The startup folder is both the certificate temp path and the folder for
            ' factura.xml. The file name is fixed, so each generation writes to the same path.
            Dim trailsLibrary As String = Application.StartupPath
            'Bandera que genera el archivo PDF
            Dim generatePdf As Boolean = True
            'Para que CFDI manejo la fecha de la operacion
            OperacionInfo.InvoiceDate = OperacionInfo.FechaFactura
            Dim certificateBAL As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
            ' This client configuration only supplies the proxy settings and the
            ' certificate-expiration notice. CFDI mode, PAC and integrator values come from
            ' MOD_General.gGeneralConfig.
            Dim GeneralConfig As CLS_EstuderConfigurationInfo = certificateBAL.GetConfig()
            'Cargar configuración general si no existe
            If MOD_General.gGeneralConfig Is Nothing Then
                Dim generalConfigBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
                ' Loaded once and cached in the module. Later calls reuse it until something
                ' resets it to Nothing.
                MOD_General.gGeneralConfig = generalConfigBAL.LoadGeneralConfiguracion()
            End If
            'Tomar datos de la compañia
            Dim companiaBAL As New CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
            Dim companiaInfo As CLS_CompaniaInfo = companiaBAL.GetCompaniaInfo
            If companiaInfo Is Nothing Then
                Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
            End If
            '..
            'Obtener Certificado a Usar
            Dim certificadoBAL As New CLS_CertificadoBAL With {
                .ConnectionString = Me.ConnectionString,
                .TempPath = trailsLibrary
            }
            ' The certificate is chosen by the invoice date, not the current date, so a
            ' back-dated invoice needs a certificate valid on that date.
            Dim certificadoInfo As CLS_CertificadoInfo = certificadoBAL.GetCertificadoActivo(OperacionInfo.FechaFactura)
            'Si existe
            If certificadoInfo Is Nothing Then
                Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            End If
            'Recuperar llave tmp del certificado
            certificadoInfo.ResultKeyFile = certificadoBAL.RestoreCertificadoFileFromDb(certificadoInfo)
            ' The key file is restored before the expiration notice, and both run before any
            ' transaction exists.
            certificadoBAL.NotifyCertificateExpiration(certificadoInfo, GeneralConfig)
            'Conecctar
            InvoiceControl = New LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
            '..
            'Obtener Serie
            Dim SerieDocumentoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL With {.ConnectionString = ConnectionString}
            Dim SerieDocumentoInfo As CLS_SerieInfo
            If OperacionInfo.Serie Is Nothing Then
                SerieDocumentoInfo = SerieDocumentoBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)
            Else
                SerieDocumentoInfo = OperacionInfo.Serie
            End If
            'Verificar Compra de Folios
            Dim folioControlBAL As New CLS_FoliosControlBAL
            Dim control_Folio As New CLS_FoliosControlInfo
            If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.v3_3 Then
                ' Reads the folio counters through InvoiceControl, so the connection must be
                ' created first. Equality passes: with 100 purchased, consumed 100 is accepted
                ' and 101 throws. This check applies only to version 3.3.
                control_Folio = folioControlBAL.GetFoliosControl(InvoiceControl)
                If control_Folio.FolioConsumidos > control_Folio.FoliosComprados Then
                    Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                End If
            End If
            'Generar CFDI
            Dim nextNumber As Integer
            ' The folio number comes from the operation, not from the serie's counter; the
            ' caller is responsible for picking it.
            nextNumber = OperacionInfo.FolioNumber
            Dim invoiceControlBAL As CLS_InvoiceControlBAL = New CLS_InvoiceControlBAL With {.ConnectionString = ConnectionString}
            Dim CFDIMonedaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMonedaBAL
            ' Amounts in the CFD use two decimals. In production the configuration below uses
            ' the decoded stored service credentials; otherwise the Konesh fields get the
            ' fixed test literals.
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
            ' PAC credentials are read only for production with PSE set to ADD, and are
            ' required then. In every other case iConfig has no PAC user or password.
            If gGeneralConfig.CFDIEnProduccion AndAlso
                gGeneralConfig.PSECFDI = CLS_GeneralConfigInfo.ePSECFDI.ADD Then
                Dim configPacBAl As New CLS_ConfiguracionPacBAL
                Dim configPac As CLS_ConfiguracionPacInfo = configPacBAl.GetConfiguracionPAC()
                If configPac IsNot Nothing Then
                    iConfig.UsuarioPAC = configPac.Usuario
                    iConfig.PasswordPAC = configPac.Password
                Else
                    Throw New Exception("No se han configurado credenciales de conexión [PAC].")
                End If

            End If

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
            ' The serie range check runs only for versions other than 3.3, which rely on the
            ' purchased-folio check instead. Example: LastFolio 500 and NextFolio 501 throws.
            If iFolio.NextFolio > iFolio.LastFolio And MOD_General.gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.v3_3 Then
                Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieDocumentoInfo.Serie))
            End If
            Dim recepcionPagosBAL As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            Dim cfdivComprobante As New CFDLib.Entities.Cfd33.Comprobante
            ' The converter's result replaces the instance created on the previous line.
            cfdivComprobante = recepcionPagosBAL.Convert2Comprobante33(OperacionInfo, companiaInfo)
            '..Actualizar folio
            cfdivComprobante.Folio = nextNumber
            If cfdivComprobante.Complemento Is Nothing Then
                cfdivComprobante.Complemento = New CFDLib.Entities.Cfd33.Complemento
            End If
            ' Any payment complement from the conversion is replaced, with the version fixed
            ' at "1.0". The Pagos list is assigned by reference, so the caller's list and the
            ' comprobante share it.
            cfdivComprobante.Complemento.RecepcionPagos = New CFDLib.Entities.Complementos.RecepcionPagos.CLS_RecepcionPagos
            cfdivComprobante.Complemento.RecepcionPagos.Version = "1.0"
            cfdivComprobante.Complemento.RecepcionPagos.Pagos = Pagos

            Try
                Dim LlavePrivada As String = certificadoInfo.ResultKeyFile
                Dim nombreArchivoCFD As String = String.Format("{0}\factura.xml", trailsLibrary)

                Dim cfdEntity As CFDLib.Entities.CfdEntity = Nothing
                ' Only version 3.3 has a generator here; the production flag decides which
                ' service environment is used.
                Select Case MOD_General.gGeneralConfig.CFDVersion
                    Case CLS_GeneralConfigInfo.eCFDVersion.v3_3
                        Dim cfd_33 As New CFDLib.CFD33()
                        cfdEntity = cfd_33.GeneraFacturaEx(iCert, iFolio, cfdivComprobante, LlavePrivada, nombreArchivoCFD, iConfig, MOD_General.gGeneralConfig.CFDIEnProduccion)
                End Select
                ' The date is taken from the comprobante built above.
                cfdEntity.Fecha = cfdivComprobante.Fecha

                ' An addenda is added only when one is given, AddendaComplemento is not 1, and
                ' its type is FACTURA or matches the operation type. BookId is set from the
                ' serie before the addenda lookup. Any addenda error is kept in AddendaText,
                ' and the document is returned without the addenda.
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
                    AddendaText = ex.Message
                    'SinMensaje
                End Try

                If cfdEntity IsNot Nothing Then

                    ' IsPaid is True only when CondicionesPago equals "CONTADO", ignoring
                    ' case. New records start neither cancelled nor sent. The XML is trimmed
                    ' before storing.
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
                    ' Overrides the OperationType set in the initializer, so the serie's
                    ' operation type is what gets stored.
                    cfdi_ComprobanteInfo.OperationType = SerieDocumentoInfo.OperationType

                    Return cfdi_ComprobanteInfo

                Else
                    Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                End If

            Catch ex As Exception
                ' Rollback and Dispose run only when a transaction was started. Errors from
                ' them are discarded so the original exception keeps propagating.
                If InvoiceControl IsNot Nothing Then
                    If InvoiceControl.Transaction IsNot Nothing Then
                        Try
                            InvoiceControl.RollBackTransaction()
                            InvoiceControl.Dispose()
                        Catch exc As Exception
                        End Try
                    End If
                End If
                ' Passes the failure to the outer handler, which logs it and wraps it.
                Throw ex
            End Try

        Catch ex As Exception
            ' A logging failure is ignored so that it cannot replace the original error.
            Dim log As New CLS_Bitacora
            Try
                log.PushBitacora(1, CLS_BitacoraInfo.eType.FISCAL, ex.Message)
            Catch exc As Exception
            End Try
            ' The stack trace is embedded in the message text, since the wrapper carries no
            ' inner exception.
            Throw New Exception(String.Format("CreateCfdWithLORVAVEXLibrary2: {0} {1}", ex.Message, ex.StackTrace))
        End Try

    End Function
#End Region


End Class
