' Saves operations keyed by series and folio, and turns one operation into a signed electronic
' voucher stored in the database. Save asks ExisteOperacionBySerieFolio whether the series/folio
' pair already exists. That lookup also writes the found Id (or 0) into the operation, so the
' following Update or Insert acts on the right row. CreateCfdWithLorvavexLibrary checks the
' series, folio availability and certificate, then maps the operation, company and receptor data
' into the CFDLib entities. The library generates the XML, the voucher is saved, and the operation
' is then marked as generated. The inherited m_OperacionDAO field is shared state that each method
' reassigns to the DAO type it needs before using it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Facturacion
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Soldenia
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityLayer.Facturacion
Imports LORVAVEX.EVRERA.DataAccess


Namespace BusinessLayer.Soldenia

    ''' <summary>
    ''' Soldenia variant of the operation logic. Operations are saved by series and folio, and a
    ''' signed voucher is built from each one.
    ''' </summary>
    Public Class CLS_SoldeniaOperacionBAL
        Inherits CLS_OperacionBAL


#Region "Transacciones"

        ''' <summary>
        ''' Works as an upsert by series and folio. The existence check must run first because it
        ''' sets OperacionInfo.Id, which Update needs to target the existing row. The returned
        ''' integer is whatever the DAO's Insert or Update reports.
        ''' </summary>
        Public Overrides Function Save(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                ' Assigned here so both Insert and Update go through the Soldenia DAO, even if
                ' another method left the base DAO in the shared field.
                m_OperacionDAO = New CLS_SoldeniaOperacionDAO
                Dim Result As Integer
                If Not ExisteOperacionBySerieFolio(SerieInfo, OperacionInfo) Then
                    Result = m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
                Else
                    Result = m_OperacionDAO.Update(SerieInfo, OperacionInfo)
                End If

                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Builds and persists a voucher for the operation and returns the saved
        ''' CLS_ComprobanteInfo. It returns Nothing without further work when the operation has no
        ''' voucher type or the series lookup finds nothing. It throws on every validation,
        ''' generation or save failure.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary(OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
            Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing
            Dim rstComprobante As Integer
            ' FoliosControlInfo is only reloaded from the database when the configured CFD version
            ' uses the purchased-folios counter; otherwise it stays as this empty instance.
            Dim bllFolioControl As CLS_FoliosControlBAL = New CLS_FoliosControlBAL()
            Dim FoliosControlInfo As CLS_FoliosControlInfo = New CLS_FoliosControlInfo()

            Try
                'Creando CFD
                Dim CFD As New CFDLib.CFD
                ' The nested entities are created up front because the mapping below assigns
                ' straight into their sub-objects' properties, which would fail on Nothing.
                Dim comprobante As New CFDLib.Entities.ComprobanteEntity
                comprobante.Emisor = New CFDLib.Entities.EmisorEntity
                comprobante.Emisor.DomicilioFiscal = New CFDLib.Entities.UbicacionEntity
                comprobante.Emisor.ExpedidoEn = New CFDLib.Entities.UbicacionEntity

                comprobante.Receptor = New CFDLib.Entities.ReceptorEntity
                comprobante.Receptor.Domicilio = New CFDLib.Entities.UbicacionEntity

                comprobante.Conceptos = New List(Of CFDLib.Entities.ConceptoEntity)
                comprobante.Impuestos = New CFDLib.Entities.ImpuestosEntity
                comprobante.Impuestos.Traslados = New List(Of CFDLib.Entities.TrasladoEntity)

                'Obteniendo Serie
                Dim traslado As New CFDLib.Entities.TrasladoEntity
                ' The series is looked up by the operation's FolioSerie. The same SerieInfo
                ' supplies the folio range and approval data, and after a successful save it also
                ' supplies the BookId and is passed to SetNextFolio.
                Dim bllSerie As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo
                SerieInfo = bllSerie.GetSeriesBySerie(OperacionInfo.FolioSerie)
                ' Checked before any validation, so an operation without a voucher type yields
                ' Nothing rather than an exception.
                If OperacionInfo.TipoComprobante Is Nothing Then Exit Function
                If Not SerieInfo Is Nothing Then
                    ' A series is rejected if it is inactive or if its approval number or year is
                    ' zero or negative.
                    If Not SerieInfo.Active Or SerieInfo.ApprovalNumber <= 0 Or SerieInfo.ApprovalYear <= 0 Then
                        Throw New Exception(String.Format("La serie indicada [{0}] no es una serie valida", SerieInfo.Serie))
                    End If
                    Dim cmd = New CLS_SqlCommandWithTransaction(ConnectionString)
                    ' Folio availability is checked in one of two ways, depending on the
                    ' configured CFD version. One is a global purchased-versus-consumed counter
                    ' read through the transactional command; the other is the series' own folio
                    ' range.
                    If gGeneralConfig.CFDVersion.Equals(CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.FoliosLorvavex) Then
                        FoliosControlInfo = bllFolioControl.GetFoliosControl(cmd)
                        ' Only consumption beyond the purchased count fails: with 100 bought and
                        ' 100 consumed the check passes, while 101 consumed throws. A missing
                        ' control record also throws.
                        If FoliosControlInfo Is Nothing OrElse FoliosControlInfo.FolioConsumidos > FoliosControlInfo.FoliosComprados Then
                            Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                        End If
                    Else
                        ' The last folio of the range is still usable: NextFolio 500 with
                        ' LastFolio 500 passes, while NextFolio 501 throws.
                        If SerieInfo.NextFolio > SerieInfo.LastFolio Then
                            Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieInfo.Serie))
                        End If
                    End If


                    Dim bll As New CLS_CertificadoBAL
                    ' The certificate is requested for the operation's invoice date, and a Nothing
                    ' result throws. Its key file is then restored from the database into
                    ' ResultKeyFile, which is later passed to the library for signing.
                    Dim objCertificadoActivoInfo = bll.GetCertificadoActivo(OperacionInfo.InvoiceDate)

                    If objCertificadoActivoInfo Is Nothing Then
                        Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                    End If

                    'Obteniendo archivos del certificado activo.
                    objCertificadoActivoInfo.ResultKeyFile = bll.RestoreCertificadoFileFromDb(objCertificadoActivoInfo)

                    'Obteniendo datos de Certificado 
                    Dim oCertificado As New CFDLib.Entities.CertificadoEntity
                    oCertificado.Active = objCertificadoActivoInfo.Active
                    oCertificado.Data = objCertificadoActivoInfo.Data
                    oCertificado.SerialNumber = objCertificadoActivoInfo.SerialNumber
                    oCertificado.ValidFrom = objCertificadoActivoInfo.ValidFrom
                    oCertificado.ValidTo = objCertificadoActivoInfo.ValidTo

                    '---------------------------------------------
                    'Obteniendo Datos Generales del Comprobante
                    Dim oFoliosEntity As New CFDLib.Entities.FoliosEntity
                    ' The folio data handed to the library is copied from the series, so its
                    ' NextFolio comes from the series counter unless overridden just below.
                    oFoliosEntity.ApprovalNumber = SerieInfo.ApprovalNumber
                    oFoliosEntity.ApprovalYear = SerieInfo.ApprovalYear
                    oFoliosEntity.FirstFolio = SerieInfo.FirstFolio
                    oFoliosEntity.LastFolio = SerieInfo.LastFolio
                    oFoliosEntity.NextFolio = SerieInfo.NextFolio
                    oFoliosEntity.Rfc = SerieInfo.Rfc
                    oFoliosEntity.SerialKey = SerieInfo.SerialKey
                    oFoliosEntity.Serie = SerieInfo.Serie

                    ' For either of two fixed license serials, NextFolio is taken from the
                    ' operation's NumeroOrden instead of the series counter. CLng throws if
                    ' NumeroOrden cannot be converted.
                    If PROCNASA.GLOBAL.CONFIG.LicenseSerial.Trim = "XXXX-XXXX-XXXX-0001" Or
                         PROCNASA.GLOBAL.CONFIG.LicenseSerial.Trim = "XXXX-XXXX-XXXX-0002" Then oFoliosEntity.NextFolio = CLng(OperacionInfo.NumeroOrden)

                    ' The date part comes from the invoice date and the time of day from the
                    ' current clock. An invoice dated on an earlier day therefore still carries
                    ' the time of generation, e.g. 14:05:30.
                    comprobante.Fecha = New Date(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)

                    comprobante.CondicionesDePago = OperacionInfo.CondicionesPago
                    comprobante.Descuento = OperacionInfo.DescuentoImporte
                    comprobante.FormaDePago = OperacionInfo.FormaPago
                    comprobante.MetodoDePago = OperacionInfo.MetodoPago
                    comprobante.MotivoDescuento = OperacionInfo.MotivoDescuento
                    comprobante.SubTotal = OperacionInfo.Subtotal
                    comprobante.Total = OperacionInfo.TotalImporte
                    ' Only the three listed TipoCfd values are mapped; any other value leaves
                    ' TipoDeComprobante at whatever default the entity has.
                    Select Case OperacionInfo.TipoComprobante.TipoCfd
                        Case TypeCFD.Ingreso
                            comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.ingreso
                        Case TypeCFD.Egreso
                            comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.egreso
                        Case TypeCFD.Traslado
                            comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.traslado
                    End Select

                    ' At least one detail line is required. Each line becomes one concept, copied
                    ' field by field in the same order as Detalle.
                    If OperacionInfo.Detalle.Count > 0 Then
                        For Each Item In OperacionInfo.Detalle
                            Dim concepto As New CFDLib.Entities.ConceptoEntity
                            concepto.Cantidad = Item.Cantidad
                            concepto.Descripcion = Item.Descripcion
                            concepto.ValorUnitario = Item.ValorUnitario
                            concepto.Importe = Item.Importe
                            concepto.NoIdentificacion = Item.Identificacion
                            concepto.Unidad = Item.Unidades
                            comprobante.Conceptos.Add(concepto)
                        Next
                    Else
                        Throw New Exception("No se han indicado conceptos [DETALLE] para la factura.")
                    End If

                    'Obteniendo informacion del Emisor
                    Dim bllCompania As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                    ' Issuer data comes from the company configuration, while the ExpedidoEn
                    ' address below comes from the operation, so the place of issue can differ
                    ' from the fiscal address.
                    Dim objCompaniaInfo = bllCompania.GetCompaniaInfo()

                    If objCompaniaInfo Is Nothing Then Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                    comprobante.Emisor.RFC = objCompaniaInfo.Rfc
                    comprobante.Emisor.Nombre = objCompaniaInfo.RazonSocial
                    comprobante.Emisor.DomicilioFiscal.Calle = objCompaniaInfo.DomicilioFical.Calle
                    comprobante.Emisor.DomicilioFiscal.NoExterior = objCompaniaInfo.DomicilioFical.noExterior
                    comprobante.Emisor.DomicilioFiscal.NoInterior = objCompaniaInfo.DomicilioFical.noInterior
                    comprobante.Emisor.DomicilioFiscal.Colonia = objCompaniaInfo.DomicilioFical.Colonia
                    comprobante.Emisor.DomicilioFiscal.Localidad = objCompaniaInfo.DomicilioFical.Localidad
                    comprobante.Emisor.DomicilioFiscal.Referencia = objCompaniaInfo.DomicilioFical.Referencia
                    comprobante.Emisor.DomicilioFiscal.Municipio = objCompaniaInfo.DomicilioFical.Municipio
                    comprobante.Emisor.DomicilioFiscal.Estado = objCompaniaInfo.DomicilioFical.Estado
                    comprobante.Emisor.DomicilioFiscal.Pais = objCompaniaInfo.DomicilioFical.Pais
                    comprobante.Emisor.DomicilioFiscal.CodigoPostal = objCompaniaInfo.DomicilioFical.CodigoPostal

                    comprobante.Emisor.ExpedidoEn.Calle = OperacionInfo.ExpedidoEn.Calle
                    comprobante.Emisor.ExpedidoEn.NoExterior = OperacionInfo.ExpedidoEn.NoExterior
                    comprobante.Emisor.ExpedidoEn.NoInterior = OperacionInfo.ExpedidoEn.NoInterior
                    comprobante.Emisor.ExpedidoEn.Colonia = OperacionInfo.ExpedidoEn.Colonia
                    comprobante.Emisor.ExpedidoEn.Localidad = OperacionInfo.ExpedidoEn.Localidad
                    comprobante.Emisor.ExpedidoEn.Referencia = OperacionInfo.ExpedidoEn.Referencia
                    comprobante.Emisor.ExpedidoEn.Municipio = OperacionInfo.ExpedidoEn.Municipio
                    comprobante.Emisor.ExpedidoEn.Estado = OperacionInfo.ExpedidoEn.Estado
                    comprobante.Emisor.ExpedidoEn.Pais = OperacionInfo.ExpedidoEn.Pais
                    comprobante.Emisor.ExpedidoEn.CodigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal

                    'Obteniendo informacion del receptor
                    comprobante.Receptor.RFC = OperacionInfo.Receptor.Rfc
                    ' Receptor data is taken entirely from the operation's Receptor, which must be
                    ' populated along with its DomicilioFical address.
                    comprobante.Receptor.Nombre = OperacionInfo.Receptor.RazonSocial
                    comprobante.Receptor.Domicilio.Calle = OperacionInfo.Receptor.DomicilioFical.Calle
                    comprobante.Receptor.Domicilio.NoExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
                    comprobante.Receptor.Domicilio.NoInterior = OperacionInfo.Receptor.DomicilioFical.noInterior
                    comprobante.Receptor.Domicilio.Colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
                    comprobante.Receptor.Domicilio.Localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
                    comprobante.Receptor.Domicilio.Referencia = OperacionInfo.Receptor.DomicilioFical.Referencia
                    comprobante.Receptor.Domicilio.Municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
                    comprobante.Receptor.Domicilio.Estado = OperacionInfo.Receptor.DomicilioFical.Estado
                    comprobante.Receptor.Domicilio.Pais = OperacionInfo.Receptor.DomicilioFical.Pais
                    comprobante.Receptor.Domicilio.CodigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal

                    'Obteniendo informacion de los impuestos
                    traslado.Tasa = OperacionInfo.TasaIva
                    ' A single transferred tax is recorded, using the operation's IVA rate and
                    ' total IVA amount.
                    traslado.Importe = OperacionInfo.TotalIva
                    comprobante.Impuestos.Traslados.Add(traslado)
                    '---------------------------------------------
                    Try
                        Dim lorvavexKeyFile As String = objCertificadoActivoInfo.ResultKeyFile
                        ' The library is given the same output path, factura.xml under TempPath,
                        ' on every call.
                        Dim xmlFactura As String = String.Format("{0}\factura.xml", TempPath)

                        ' The certificate, folio data, voucher entity and restored key file go to
                        ' the library in one call. A Nothing result is treated as a failure to
                        ' generate.
                        Dim Document = CFD.GeneraFacturaEx(oCertificado, oFoliosEntity, comprobante, lorvavexKeyFile, xmlFactura)
                        If Not Document Is Nothing Then
                            ' The document's date is overwritten with the composed date, so the
                            ' stored InvoiceDate and the document carry the same value.
                            Document.Fecha = comprobante.Fecha

                            ComprobanteInfo = New CLS_ComprobanteInfo
                            ComprobanteInfo.CertificateSerialNumber = Document.NoCertificado
                            ComprobanteInfo.CFDXML = Document.CFDXML.Trim
                            ComprobanteInfo.DigitalSeal = Document.Sello
                            ComprobanteInfo.FolioApprovalNumber = Document.ApprovalNumber
                            ComprobanteInfo.FolioApprovalYear = Document.ApprovalYear
                            ComprobanteInfo.FolioSeries = Document.Serie
                            ' The folio is stored as text. The series, approval number and year
                            ' are read back from the generated document rather than from
                            ' SerieInfo.
                            ComprobanteInfo.FolioNumber = CStr(Document.Folio)
                            ComprobanteInfo.OriginalString = Document.CadenaOriginal
                            ComprobanteInfo.Version = Document.Version
                            ComprobanteInfo.InvoiceDate = comprobante.Fecha
                            ComprobanteInfo.ReceptorRfc = comprobante.Receptor.RFC
                            ComprobanteInfo.ReceptorName = comprobante.Receptor.Nombre
                            ' The email comes from the operation's receptor, while RFC and name
                            ' are read back from the voucher entity.
                            ComprobanteInfo.Email = OperacionInfo.Receptor.Email
                            ComprobanteInfo.SubTotal = CDec(comprobante.SubTotal)
                            ComprobanteInfo.Iva = OperacionInfo.TotalIva
                            ComprobanteInfo.Total = CDec(comprobante.Total)
                            ComprobanteInfo.IsCancelled = False
                            ComprobanteInfo.IsSent = False
                            ComprobanteInfo.OperationType = OperacionInfo.TipoComprobante.Id
                            ComprobanteInfo.OperationId = OperacionInfo.Id

                            Dim bllComprobante As New CLS_ComprobanteBAL
                            ' DateTime.MinValue is passed as the second argument of the voucher
                            ' save. A result of zero or less counts as a failed save and throws.
                            rstComprobante = bllComprobante.Save(ComprobanteInfo, DateTime.MinValue)
                            ' SetNextFolio, the generated flag and the book assignment only run
                            ' after the voucher row is saved with a positive result.
                            If rstComprobante > 0 Then
                                'Actualizando folios
                                bllSerie.SetNextFolio(SerieInfo)

                                'Actualizando estado de cobranza
                                OperacionInfo.IsGenerated = True
                                'Agregando Libro
                                OperacionInfo.BookId = SerieInfo.BookId

                                ' The shared DAO field is switched to the base DAO for the status
                                ' update. Any later use of m_OperacionDAO on this instance sees
                                ' the base type until Save or the lookup reassigns it.
                                m_OperacionDAO = New CLS_OperacionDAO
                                m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "")
                            Else
                                Throw New Exception("Problema al guardar [CFD] en Base de Datos. Contacte a su administrador de sistemas.")
                            End If
                        Else
                            Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If

                Return ComprobanteInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "Metodos de Consulta"

        ''' <summary>
        ''' Returns whether the series/folio pair already has an operation. As a side effect that
        ''' Save depends on, it sets OperacionInfo.Id to the found Id or to 0.
        ''' </summary>
        Private Function ExisteOperacionBySerieFolio(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As Boolean
            Try
                m_OperacionDAO = New CLS_SoldeniaOperacionDAO
                ' The cast is needed to reach GetOperacionBySerieFolio, which belongs to the
                ' Soldenia DAO just assigned.
                Dim Result = DirectCast(m_OperacionDAO, CLS_SoldeniaOperacionDAO).GetOperacionBySerieFolio(SerieInfo, OperacionInfo)

                If Not Result Is Nothing Then
                    OperacionInfo.Id = Result.Id
                    Return True
                End If

                ' Resetting to 0 means the Insert path starts from a clean Id, even when the
                ' caller passed one in.
                OperacionInfo.Id = 0
                Return False
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

    End Class

End Namespace
