' Saves an operation and turns it into a signed fiscal receipt using the CFDLib library. Save
' calls ExisteOperacion, which looks the operation up by series and folio, writes the stored Id
' (or 0) back into the operation, and so decides between Update and Insert.
' CreateCfdWithLorvavexLibrary first checks the series, the folio or stamp availability and the
' active certificate. It then maps the operation into a CFDLib ComprobanteEntity, calls
' GeneraFacturaEx, saves the resulting receipt, and finally advances the series folio and marks
' the operation generated. Both paths reassign the inherited m_OperacionDAO field, so whichever
' method ran last decides which DAO that field holds.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Soldenia
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Soldenia

Namespace BusinessLayer.Soldenia

    ''' <summary>
    ''' Soldenia variant of the operation logic. It saves operations through
    ''' CLS_SoldeniaOperacionDAO and builds fiscal receipts with CFDLib.
    ''' </summary>
    Public Class CLS_SoldeniaOperacionBAL
        Inherits CLS_OperacionBAL

        ''' <summary>
        ''' Returns whatever the DAO's Update or Insert returns. ExisteOperacion runs before either
        ''' call and overwrites OperacionInfo.Id with the stored Id or 0, so the DAO always sees an
        ''' Id that matches the lookup.
        ''' </summary>
        Public Overrides Function Save(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                ' ExisteOperacion assigns its own fresh Soldenia DAO right after this, so the
                ' instance that performs Update or Insert is the one created there.
                Me.m_OperacionDAO = New CLS_SoldeniaOperacionDAO
                If Me.ExisteOperacion(SerieInfo, OperacionInfo) Then
                    Return m_OperacionDAO.Update(SerieInfo, OperacionInfo)
                Else
                    Return m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns the saved receipt record. It returns Nothing when the operation has no
        ''' TipoComprobante or the series lookup finds nothing, and throws on any failed check. The
        ''' series, operation and status updates only happen after the receipt record saves
        ''' successfully.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
            ' FoliosControlInfo keeps this empty instance unless the version 4 branch replaces it
            ' with the stamp-control row.
            Dim oFolioBal As New CLS_FoliosControlBAL
            Dim FoliosControlInfo As New CLS_FoliosControlInfo
            Try
                Dim cfd As New CFDLib.CFD
                Dim cfdComprobante As New CFDLib.Entities.ComprobanteEntity
                cfdComprobante.Emisor = New CFDLib.Entities.EmisorEntity
                cfdComprobante.Emisor.DomicilioFiscal = New CFDLib.Entities.UbicacionEntity
                cfdComprobante.Emisor.ExpedidoEn = New CFDLib.Entities.UbicacionEntity
                cfdComprobante.Receptor = New CFDLib.Entities.ReceptorEntity
                cfdComprobante.Receptor.Domicilio = New CFDLib.Entities.UbicacionEntity
                cfdComprobante.Conceptos = New List(Of CFDLib.Entities.ConceptoEntity)
                cfdComprobante.Impuestos = New CFDLib.Entities.ImpuestosEntity
                cfdComprobante.Impuestos.Traslados = New List(Of CFDLib.Entities.TrasladoEntity)
                ' A single transfer-tax entity, filled near the end from the operation's VAT rate
                ' and VAT total.
                Dim cfdTraslado As New CFDLib.Entities.TrasladoEntity

                Dim SerieBal As New CLS_SerieBAL
                ' The series comes from the operation's FolioSerie. If it is Nothing, the whole
                ' body below is skipped and the method falls through to Return Nothing.
                Dim SerieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(OperacionInfo.FolioSerie)
                If Not OperacionInfo.TipoComprobante Is Nothing AndAlso Not SerieInfo Is Nothing Then
                    ' A series is usable only if it is active and has an approval number and
                    ' approval year that are both above zero. Failing any one of the three throws.
                    If (SerieInfo.Active = False Or SerieInfo.ApprovalNumber <= 0 Or SerieInfo.ApprovalYear <= 0) Then
                        Throw New System.Exception("La serie " & SerieInfo.Serie & " no esta activa o no ha sido aprobada por el SAT")
                    End If

                    ' This data-access object is used only for the stamp-control query in the
                    ' version 4 branch.
                    Dim GeneralDao As New PROCNASA.DataAccess.CLS_SqlCommandWithTransaction(ConnectionString)
                    ' Version 4 checks the pool of purchased stamps, while other versions check
                    ' the series folio range. With version 4, 50 consumed of 50 bought still
                    ' passes but 51 of 50 throws. Otherwise NextFolio 100 with LastFolio 100
                    ' passes but NextFolio 101 throws, so the last folio in the range is still
                    ' usable.
                    If gGeneralConfig.CFDVersion = 4 Then
                        'Obtenermos el numero de timbres restantes para la serie
                        FoliosControlInfo = oFolioBal.GetFoliosControl(GeneralDao)
                        If FoliosControlInfo Is Nothing OrElse FoliosControlInfo.FolioConsumidos > FoliosControlInfo.FoliosComprados Then
                            Throw New Exception(String.Format("No hay folios para utilizar en la serie:{0} le sugerimos ponerse en contacto con Calvovex para obtener mas timbres", OperacionInfo.FolioSerie))
                        End If
                    Else
                        If SerieInfo.NextFolio > SerieInfo.LastFolio Then Throw New Exception(String.Format("Ya no hay folios disponibles para utilizar en la serie:{0} , previo a esto asegurese de actualizar el rango de folios en el catalogo de series", SerieInfo.Serie))
                    End If

                    Dim CertificadoBal As New CLS_CertificadoBAL
                    ' The certificate is chosen for the invoice date, not for today. Nothing means
                    ' no certificate covers that date, and the method throws.
                    Dim Certificado As CLS_CertificadoInfo = CertificadoBal.GetCertificadoActivo(OperacionInfo.InvoiceDate)
                    If Certificado Is Nothing Then Throw New System.Exception("No hay ningun certificado activo y vigente para la fecha de emision del comprobante fiscal.")

                    ' The key content restored from the database is what later goes to
                    ' GeneraFacturaEx as Cadena.
                    Certificado.ResultKeyFile = CertificadoBal.RestoreCertificadoFileFromDb(Certificado)

                    ' Copies the certificate field by field into the library's own entity type,
                    ' which is the type GeneraFacturaEx takes.
                    Dim cLib_Certificado As New CFDLib.Entities.CertificadoEntity
                    cLib_Certificado.Active = Certificado.Active
                    cLib_Certificado.Data = Certificado.Data
                    cLib_Certificado.SerialNumber = Certificado.SerialNumber
                    cLib_Certificado.ValidFrom = Certificado.ValidFrom
                    cLib_Certificado.ValidTo = Certificado.ValidTo


                    ' Hands the series' approval data, folio range and next folio to the library
                    ' in its own entity type.
                    Dim cLib_Folio As New CFDLib.Entities.FoliosEntity
                    cLib_Folio.ApprovalNumber = SerieInfo.ApprovalNumber
                    cLib_Folio.ApprovalYear = SerieInfo.ApprovalYear
                    cLib_Folio.FirstFolio = SerieInfo.FirstFolio
                    cLib_Folio.LastFolio = SerieInfo.LastFolio
                    cLib_Folio.NextFolio = SerieInfo.NextFolio
                    cLib_Folio.Rfc = SerieInfo.Rfc
                    cLib_Folio.SerialKey = SerieInfo.SerialKey
                    cLib_Folio.Serie = SerieInfo.Serie

                    ' For two specific license serial values (compared after trimming), the next
                    ' folio is taken from the operation's NumeroOrden instead of the series. CLng
                    ' throws if NumeroOrden is not numeric.
                    If CONFIG.LicenseSerial.Trim = "NVF-01" Or CONFIG.LicenseSerial.Trim = "NFS-01" Then
                        cLib_Folio.NextFolio = CLng(OperacionInfo.NumeroOrden)
                    End If

                    ' The date part comes from InvoiceDate and the time part from the current
                    ' clock. An InvoiceDate at midnight built at 14:05:30 therefore carries
                    ' 14:05:30.
                    cfdComprobante.Fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
                    cfdComprobante.CondicionesDePago = OperacionInfo.CondicionesPago
                    cfdComprobante.Descuento = OperacionInfo.DescuentoImporte
                    cfdComprobante.FormaDePago = OperacionInfo.FormaPago
                    cfdComprobante.MetodoDePago = OperacionInfo.MetodoPago
                    cfdComprobante.MotivoDescuento = OperacionInfo.MotivoDescuento
                    cfdComprobante.SubTotal = OperacionInfo.Subtotal
                    cfdComprobante.Total = OperacionInfo.TotalImporte

                    ' A TipoCfd that matches none of the three cases leaves TipoDeComprobante at
                    ' whatever default the entity has.
                    Select Case OperacionInfo.TipoComprobante.TipoCfd
                        Case TypeCFD.Ingreso
                            cfdComprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Ingreso
                        Case TypeCFD.Egreso
                            cfdComprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Egreso
                        Case TypeCFD.Traslado
                            cfdComprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.Traslado
                    End Select
                    Dim cfdConcepto As CFDLib.Entities.ConceptoEntity
                    ' An operation with no detail lines is rejected, because a receipt cannot be
                    ' built without line items. If Detalle itself is Nothing, Count raises a
                    ' NullReferenceException before this check can apply.
                    If OperacionInfo.Detalle.Count > 0 Then
                        For Each itemc As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                            cfdConcepto = New CFDLib.Entities.ConceptoEntity
                            cfdConcepto.Cantidad = itemc.Cantidad
                            cfdConcepto.Descripcion = itemc.Descripcion
                            cfdConcepto.ValorUnitario = itemc.ValorUnitario
                            cfdConcepto.Importe = itemc.Importe
                            cfdConcepto.NoIdentificacion = itemc.Identificacion
                            cfdConcepto.Unidad = itemc.Unidades
                            cfdComprobante.Conceptos.Add(cfdConcepto)
                        Next
                    Else
                        Throw New Exception("No se puede generar un comprobante fiscal sin partidas")
                    End If

                    '-- EMISOR --'
                    Dim BusinessCompany As New DefaultBooks.CLS_CompaniaBAL
                    ' The issuer's identity and fiscal address come from the company declared in
                    ' the accounting application. If no company is declared, the method throws
                    ' here.
                    Dim DefaultCompany As DefaultBooks.CLS_CompaniaInfo = BusinessCompany.GetCompaniaInfo()
                    If DefaultCompany Is Nothing Then Throw New System.Exception("No has declarado la empresa en la aplicacion de contabilidad, asegurate de capturalo.")

                    cfdComprobante.Emisor.RFC = DefaultCompany.Rfc
                    cfdComprobante.Emisor.Nombre = DefaultCompany.RazonSocial
                    cfdComprobante.Emisor.DomicilioFiscal.Calle = DefaultCompany.DomicilioFical.Calle
                    cfdComprobante.Emisor.DomicilioFiscal.NoExterior = DefaultCompany.DomicilioFical.noExterior
                    cfdComprobante.Emisor.DomicilioFiscal.NoInterior = DefaultCompany.DomicilioFical.noInterior
                    cfdComprobante.Emisor.DomicilioFiscal.Colonia = DefaultCompany.DomicilioFical.Colonia
                    cfdComprobante.Emisor.DomicilioFiscal.Localidad = DefaultCompany.DomicilioFical.Localidad
                    cfdComprobante.Emisor.DomicilioFiscal.Referencia = DefaultCompany.DomicilioFical.Referencia
                    cfdComprobante.Emisor.DomicilioFiscal.Municipio = DefaultCompany.DomicilioFical.Municipio
                    cfdComprobante.Emisor.DomicilioFiscal.Estado = DefaultCompany.DomicilioFical.Estado
                    cfdComprobante.Emisor.DomicilioFiscal.Pais = DefaultCompany.DomicilioFical.Pais
                    cfdComprobante.Emisor.DomicilioFiscal.CodigoPostal = DefaultCompany.DomicilioFical.CodigoPostal
                    ' The issuing location comes from the operation rather than the company, so it
                    ' can differ from the fiscal address above.
                    cfdComprobante.Emisor.ExpedidoEn.Calle = OperacionInfo.ExpedidoEn.Calle
                    cfdComprobante.Emisor.ExpedidoEn.NoExterior = OperacionInfo.ExpedidoEn.NoExterior
                    cfdComprobante.Emisor.ExpedidoEn.NoInterior = OperacionInfo.ExpedidoEn.NoInterior
                    cfdComprobante.Emisor.ExpedidoEn.Colonia = OperacionInfo.ExpedidoEn.Colonia
                    cfdComprobante.Emisor.ExpedidoEn.Localidad = OperacionInfo.ExpedidoEn.Localidad
                    cfdComprobante.Emisor.ExpedidoEn.Referencia = OperacionInfo.ExpedidoEn.Referencia
                    cfdComprobante.Emisor.ExpedidoEn.Municipio = OperacionInfo.ExpedidoEn.Municipio
                    cfdComprobante.Emisor.ExpedidoEn.Estado = OperacionInfo.ExpedidoEn.Estado
                    cfdComprobante.Emisor.ExpedidoEn.Pais = OperacionInfo.ExpedidoEn.Pais
                    cfdComprobante.Emisor.ExpedidoEn.CodigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal

                    '-- RECEPTOR --'
                    cfdComprobante.Receptor.RFC = OperacionInfo.Receptor.Rfc
                    ' Receiver name, RFC and address are copied from OperacionInfo.Receptor. Its
                    ' Email is kept for the receipt record further down.
                    cfdComprobante.Receptor.Nombre = OperacionInfo.Receptor.RazonSocial
                    cfdComprobante.Receptor.Domicilio.Calle = OperacionInfo.Receptor.DomicilioFical.Calle
                    cfdComprobante.Receptor.Domicilio.NoExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
                    cfdComprobante.Receptor.Domicilio.NoInterior = OperacionInfo.Receptor.DomicilioFical.noInterior
                    cfdComprobante.Receptor.Domicilio.Colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
                    cfdComprobante.Receptor.Domicilio.Localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
                    cfdComprobante.Receptor.Domicilio.Referencia = OperacionInfo.Receptor.DomicilioFical.Referencia
                    cfdComprobante.Receptor.Domicilio.Municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
                    cfdComprobante.Receptor.Domicilio.Estado = OperacionInfo.Receptor.DomicilioFical.Estado
                    cfdComprobante.Receptor.Domicilio.Pais = OperacionInfo.Receptor.DomicilioFical.Pais
                    cfdComprobante.Receptor.Domicilio.CodigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal

                    ' Only one transfer-tax line is sent. Its rate and amount come from the
                    ' operation's totals and are not summed from the detail lines.
                    cfdTraslado.Tasa = OperacionInfo.TasaIva
                    cfdTraslado.Importe = OperacionInfo.TotalIva
                    cfdComprobante.Impuestos.Traslados.Add(cfdTraslado)

                    Try
                        Dim Cadena As String = Certificado.ResultKeyFile
                        ' The working path passed to the library is TempPath with a literal "0"
                        ' appended.
                        Dim Path As String = String.Format("{0}0", TempPath)
                        ' The library receives the certificate, the folio data, the filled
                        ' receipt, the restored key content and the working path. A Nothing result
                        ' is turned into an exception below.
                        Dim CfdEntityResult As CFDLib.Entities.CfdEntity = cfd.GeneraFacturaEx(cLib_Certificado, cLib_Folio, cfdComprobante, Cadena, Path)
                        If Not CfdEntityResult Is Nothing Then
                            'Asignamos la hora correcta al comprobante
                            CfdEntityResult.Fecha = cfdComprobante.Fecha
                            ' The record mixes two sources. Certificate number, trimmed XML, seal,
                            ' approval data, series, folio, original string and version come from
                            ' the library result. Date, receiver, subtotal and total come from the
                            ' entity that was sent, and VAT and email come from the operation.
                            Dim ComprobanteInfo As New CLS_ComprobanteInfo
                            ComprobanteInfo.CertificateSerialNumber = CfdEntityResult.NoCertificado
                            ComprobanteInfo.CFDXML = CfdEntityResult.CFDXML.Trim
                            ComprobanteInfo.DigitalSeal = CfdEntityResult.Sello
                            ComprobanteInfo.FolioApprovalNumber = CfdEntityResult.ApprovalNumber
                            ComprobanteInfo.FolioApprovalYear = CfdEntityResult.ApprovalYear
                            ComprobanteInfo.FolioSeries = CfdEntityResult.Serie
                            ComprobanteInfo.FolioNumber = CStr(CfdEntityResult.Folio)
                            ComprobanteInfo.OriginalString = CfdEntityResult.CadenaOriginal
                            ComprobanteInfo.Version = CfdEntityResult.Version
                            ComprobanteInfo.InvoiceDate = cfdComprobante.Fecha
                            ComprobanteInfo.ReceptorRfc = cfdComprobante.Receptor.RFC
                            ComprobanteInfo.ReceptorName = cfdComprobante.Receptor.Nombre
                            ComprobanteInfo.Email = OperacionInfo.Receptor.Email
                            ComprobanteInfo.SubTotal = CDec(cfdComprobante.SubTotal)
                            ComprobanteInfo.Iva = OperacionInfo.TotalIva
                            ComprobanteInfo.Total = CDec(cfdComprobante.Total)
                            ' A new receipt starts neither cancelled nor sent.
                            ComprobanteInfo.IsCancelled = False
                            ComprobanteInfo.IsSent = False
                            ComprobanteInfo.OperationType = OperacionInfo.TipoComprobante.Id
                            ComprobanteInfo.OperationId = OperacionInfo.Id

                            Dim ComprobanteBal As New CLS_ComprobanteBAL
                            ' A return value above zero counts as success. Only then is the series
                            ' advanced, the operation flagged and BookId copied from the series.
                            ' Otherwise the method throws and the series folio stays where it was.
                            If ComprobanteBal.Save(ComprobanteInfo, DateTime.MinValue) > 0 Then
                                ' The folio is advanced only after the receipt row exists, so a
                                ' failed save does not use up a folio number.
                                SerieBal.SetNextFolio(SerieInfo)
                                OperacionInfo.IsGenerated = True
                                OperacionInfo.BookId = SerieInfo.BookId
                                ' This replaces the DAO set in Save with the base CLS_OperacionDAO
                                ' for the status update. Save and ExisteOperacion create a new
                                ' Soldenia DAO each time, so they are not affected.
                                Me.m_OperacionDAO = New CLS_OperacionDAO
                                ' Records the operation as generated, passing an empty string as
                                ' the second argument.
                                Me.m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, String.Empty)
                            Else
                                Throw New System.Exception("No se ha creado el registro del comprobante fiscal correctamente.")
                            End If

                            Return ComprobanteInfo
                        Else
                            Throw New System.Exception("No se ha generado ningun comprobante con informacion del proveedor de enlace.")
                        End If

                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Catch ex As Exception
                Throw ex
            End Try
            ' Reached only when TipoComprobante or the series lookup was Nothing, since every
            ' other path either returns the receipt or throws.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns whether the operation already exists. It also sets a_OperacionInfo.Id to the
        ''' stored Id when found, or to 0 when not, and Save depends on that side effect.
        ''' </summary>
        Private Function ExisteOperacion(ByVal a_SerieInfo As CLS_SerieInfo, ByVal a_OperacionInfo As CLS_OperacionInfo) As Boolean
            Try
                Dim oTempOperacionInfo As CLS_OperacionInfo
                Me.m_OperacionDAO = New CLS_SoldeniaOperacionDAO
                ' Casts the field back to the Soldenia DAO to reach GetOperacionBySerieFolio,
                ' which looks the operation up by series and folio.
                oTempOperacionInfo = DirectCast(CObj(m_OperacionDAO), CLS_SoldeniaOperacionDAO).GetOperacionBySerieFolio(a_SerieInfo, a_OperacionInfo)
                If Not oTempOperacionInfo Is Nothing Then
                    a_OperacionInfo.Id = oTempOperacionInfo.Id
                    Return True
                Else
                    ' Resetting to 0 keeps an Id already set by the caller from carrying into the
                    ' Insert path.
                    a_OperacionInfo.Id = 0
                    Return False
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
