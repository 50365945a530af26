' Turns a sales operation into a signed electronic invoice (CFD), stores it, and looks up whether
' an operation is already recorded. GeneraCFD first checks the operation type, its folio series
' and a certificate valid on the invoice date, then fills a Comprobante from the operation, the
' company configuration and the receiver, signs it and saves the resulting receipt. Only after
' that save reports success does it advance the series folio and mark the operation generated
' through a new m_OperacionDAO. The two ExisteOperacion overloads query m_OperacionDAO and copy
' the stored Id, BookId and status flags onto the caller's operation object, resetting Id to 0
' when nothing counts as a match.
Imports Scisa.eFact.BusinessObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAcessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA
Imports System.Runtime.Serialization.Formatters.Binary
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessLayer


Partial Public Class CLS_OperacionBAL


    Private OperacionDAO As New CLS_OperacionDAO
    Private BookSeries As New List(Of Integer)

    '
    ' Funcion fuera de uso. Manejar funcion CreateCfdWithLorvavexLibrary
    '
    <Obsolete("Funcion fuera de uso. Manejar funcion CreateCfdWithLorvavexLibrary", False)>
    Public Overridable Function GeneraCFD(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        ' In the shown paths the function either returns 1 or throws; each validation failure is
        ' an Exception whose message tells the user what to correct, and nothing is written to the
        ' database until signing has succeeded.
        Try
            Dim SeriesBAL As New BusinessLayer.CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo

            ' The series is looked up before the operation type is checked, so this query runs
            ' even when the type turns out to be missing.
            SerieInfo = SeriesBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)

            If OperacionInfo.TipoComprobante Is Nothing Then
                Throw New Exception("No se ha especificado TIPO de OPERACION.")
            End If

            If SerieInfo Is Nothing Then
                '
                ' Serie no especificada.
                '
                Throw New Exception("No se ha especificado [SERIE] para la factura.")
            End If

            ' A series is rejected if any of the three conditions holds; for example, an active
            ' series with ApprovalNumber 0 still fails.
            If Not SerieInfo.Active Or SerieInfo.ApprovalNumber <= 0 Or SerieInfo.ApprovalYear <= 0 Then
                '
                ' Debe existir la serie
                '
                Throw New Exception("La serie indicada [" & SerieInfo.Serie & "] no es una serie valida")
            End If

            ' NextFolio may equal LastFolio: with LastFolio 100, folio 100 can still be issued,
            ' while NextFolio 101 means the range is used up.
            If SerieInfo.NextFolio > SerieInfo.LastFolio Then
                Throw New Exception("No hay folios disponibles para la serie [" & SerieInfo.Serie & "]. Favor de verificar su serie.")
            End If

            '
            ' Obtenemos un certificado Activo.
            '
            Dim CertificadoBAL As New CLS_CertificadoBAL
            Dim CertificadoInfo As CLS_CertificadoInfo

            ' The certificate is chosen by the operation's invoice date, not by the current date,
            ' so an older invoice date can select a different certificate.
            CertificadoInfo = CertificadoBAL.GetCertificadoActivo(OperacionInfo.InvoiceDate)

            If CertificadoInfo Is Nothing Then
                Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            End If

            ' The signer works with its own Certificate type, so the stored certificate fields are
            ' copied across one by one.
            Dim EntidadCertificate As New Scisa.eFact.BusinessObjects.Certificate
            EntidadCertificate.Active = CertificadoInfo.Active
            EntidadCertificate.Data = CertificadoInfo.Data
            EntidadCertificate.SerialNumber = CertificadoInfo.SerialNumber
            EntidadCertificate.ValidFrom = CertificadoInfo.ValidFrom
            EntidadCertificate.ValidTo = CertificadoInfo.ValidTo

            ' This folio object is used twice: by the license check just below and again by Sign,
            ' so both see the same series values read above.
            Dim EntidadFolios As New Scisa.eFact.BusinessObjects.Folios
            EntidadFolios.ApprovalNumber = SerieInfo.ApprovalNumber
            EntidadFolios.ApprovalYear = SerieInfo.ApprovalYear
            EntidadFolios.FirstFolio = SerieInfo.FirstFolio
            EntidadFolios.LastFolio = SerieInfo.LastFolio
            EntidadFolios.NextFolio = SerieInfo.NextFolio
            EntidadFolios.RFC = SerieInfo.Rfc
            EntidadFolios.SerialKey = SerieInfo.SerialKey
            EntidadFolios.Series = SerieInfo.Serie
            '
            ' Creamos y validamos el Folio.
            '
            If Not Scisa.eFact.Cryptography.LicenseValidator.IsValid(EntidadFolios) Then
                Throw New Exception("La licencia de la serie no es valida.")
            End If
            '
            ' Creamos la Entidad Comprobante de eFactura/eCFD
            '
            Dim EntidadComprobante As New Scisa.eFact.BusinessObjects.Comprobante
            ' Only the day comes from InvoiceDate; the time of day comes from the clock. An
            ' invoice day stored at 00:00 and signed at 14:22:07 gets that day at 14:22:07.
            EntidadComprobante.fecha = New Date(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
            EntidadComprobante.condicionesDePago = OperacionInfo.CondicionesPago
            EntidadComprobante.descuento = OperacionInfo.DescuentoImporte
            EntidadComprobante.formaDePago = OperacionInfo.FormaPago
            EntidadComprobante.metodoDePago = OperacionInfo.MetodoPago
            EntidadComprobante.motivoDescuento = OperacionInfo.MotivoDescuento
            EntidadComprobante.subTotal = OperacionInfo.Subtotal
            EntidadComprobante.total = OperacionInfo.TotalImporte
            ' Any TipoCfd other than Ingreso becomes Egreso in the document.
            EntidadComprobante.tipoDeComprobante = IIf(OperacionInfo.TipoComprobante.TipoCfd = TypeCFD.Ingreso, Scisa.eFact.BusinessObjects.ComprobanteTipoDeComprobante.Ingreso, Scisa.eFact.BusinessObjects.ComprobanteTipoDeComprobante.Egreso)
            '
            ' Llenamos los conceptos.
            '
            If OperacionInfo.Detalle.Count > 0 Then
                For Each DetailInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                    Dim EntidadConcepto As New Scisa.eFact.BusinessObjects.ComprobanteConcepto()
                    EntidadConcepto.cantidad = DetailInfo.Cantidad
                    EntidadConcepto.descripcion = DetailInfo.Descripcion
                    EntidadConcepto.importe = DetailInfo.Importe
                    EntidadConcepto.noIdentificacion = DetailInfo.Identificacion
                    EntidadConcepto.unidad = DetailInfo.Unidades
                    EntidadConcepto.valorUnitario = DetailInfo.ValorUnitario
                    ' Concepts are added in the order of OperacionInfo.Detalle, and each line's
                    ' amounts are copied as given, with no recalculation.
                    EntidadComprobante.Conceptos.Add(EntidadConcepto)
                Next
            Else
                Throw New Exception("No se han indicado conceptos [DETALLE] para la factura.")
            End If
            '
            ' Validamos Compania Emisora.
            '
            Dim CompaniaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            Dim CompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

            ' The issuer's name, RFC and fiscal address come from the company configuration, while
            ' the ExpedidoEn (issued-at) address below comes from the operation itself.
            CompaniaInfo = CompaniaBAL.GetCompaniaInfo
            '
            ' Pasamos los datos del Emisor.
            '
            If CompaniaInfo Is Nothing Then
                Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
            End If

            EntidadComprobante.Emisor.rfc = CompaniaInfo.Rfc
            EntidadComprobante.Emisor.nombre = CompaniaInfo.RazonSocial
            EntidadComprobante.Emisor.DomicilioFiscal.calle = CompaniaInfo.DomicilioFical.Calle
            EntidadComprobante.Emisor.DomicilioFiscal.noExterior = CompaniaInfo.DomicilioFical.noExterior
            EntidadComprobante.Emisor.DomicilioFiscal.noInterior = CompaniaInfo.DomicilioFical.noInterior
            EntidadComprobante.Emisor.DomicilioFiscal.colonia = CompaniaInfo.DomicilioFical.Colonia
            EntidadComprobante.Emisor.DomicilioFiscal.localidad = CompaniaInfo.DomicilioFical.Localidad
            EntidadComprobante.Emisor.DomicilioFiscal.municipio = CompaniaInfo.DomicilioFical.Municipio
            EntidadComprobante.Emisor.DomicilioFiscal.estado = CompaniaInfo.DomicilioFical.Estado
            EntidadComprobante.Emisor.DomicilioFiscal.pais = CompaniaInfo.DomicilioFical.Pais
            EntidadComprobante.Emisor.DomicilioFiscal.codigoPostal = CompaniaInfo.DomicilioFical.CodigoPostal
            EntidadComprobante.Emisor.DomicilioFiscal.referencia = CompaniaInfo.DomicilioFical.Referencia

            EntidadComprobante.Emisor.ExpedidoEn.calle = OperacionInfo.ExpedidoEn.Calle
            EntidadComprobante.Emisor.ExpedidoEn.noExterior = OperacionInfo.ExpedidoEn.NoExterior
            EntidadComprobante.Emisor.ExpedidoEn.noInterior = OperacionInfo.ExpedidoEn.NoInterior
            EntidadComprobante.Emisor.ExpedidoEn.colonia = OperacionInfo.ExpedidoEn.Colonia
            EntidadComprobante.Emisor.ExpedidoEn.localidad = OperacionInfo.ExpedidoEn.Localidad
            EntidadComprobante.Emisor.ExpedidoEn.municipio = OperacionInfo.ExpedidoEn.Municipio
            EntidadComprobante.Emisor.ExpedidoEn.estado = OperacionInfo.ExpedidoEn.Estado
            EntidadComprobante.Emisor.ExpedidoEn.pais = OperacionInfo.ExpedidoEn.Pais
            EntidadComprobante.Emisor.ExpedidoEn.codigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal
            EntidadComprobante.Emisor.ExpedidoEn.referencia = OperacionInfo.ExpedidoEn.Referencia
            '
            ' Pasamos datos del Receptor.
            '
            EntidadComprobante.Receptor.rfc = OperacionInfo.Receptor.Rfc
            EntidadComprobante.Receptor.nombre = OperacionInfo.Receptor.RazonSocial
            EntidadComprobante.Receptor.Domicilio.calle = OperacionInfo.Receptor.DomicilioFical.Calle
            EntidadComprobante.Receptor.Domicilio.noExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
            EntidadComprobante.Receptor.Domicilio.noInterior = OperacionInfo.Receptor.DomicilioFical.noInterior
            EntidadComprobante.Receptor.Domicilio.colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
            EntidadComprobante.Receptor.Domicilio.localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
            EntidadComprobante.Receptor.Domicilio.municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
            EntidadComprobante.Receptor.Domicilio.estado = OperacionInfo.Receptor.DomicilioFical.Estado
            EntidadComprobante.Receptor.Domicilio.pais = OperacionInfo.Receptor.DomicilioFical.Pais
            EntidadComprobante.Receptor.Domicilio.codigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal
            EntidadComprobante.Receptor.Domicilio.referencia = OperacionInfo.Receptor.DomicilioFical.Referencia
            '
            ' Pasamos datos fiscales. IVA y Retenciones.
            '
            Dim Iva As New Scisa.eFact.BusinessObjects.ComprobanteImpuestosTraslado
            Iva.tasa = OperacionInfo.TasaIva
            Iva.importe = OperacionInfo.TotalIva
            EntidadComprobante.Impuestos.Traslados.Add(Iva)
            '
            ' Finalmente generamos el CFD y lo guardamos.
            '
            Try
                Dim EntidadCFD As Scisa.eFact.BusinessObjects.CFD

                ' Sign receives the certificate, the folio range and the filled document; when it
                ' returns Nothing, the branch at the end raises a retry message instead of saving.
                EntidadCFD = Scisa.eFact.Cryptography.Signer.Sign(EntidadCertificate, EntidadFolios, EntidadComprobante)
                Dim ComprobanteInfo As CLS_ComprobanteInfo
                If Not EntidadCFD Is Nothing Then
                    ComprobanteInfo = New CLS_ComprobanteInfo

                    ' The signed values (seal, original string, XML, folio data) come from the
                    ' signer's result, while dates, receiver and amounts are taken from the
                    ' Comprobante built above.
                    ComprobanteInfo.CertificateSerialNumber = EntidadCFD.CertificateSerialNumber
                    ComprobanteInfo.CFDXML = EntidadCFD.CFDXML
                    ComprobanteInfo.DigitalSeal = EntidadCFD.DigitalSeal
                    ComprobanteInfo.FolioApprovalNumber = EntidadCFD.FolioApprovalNumber
                    ComprobanteInfo.FolioApprovalYear = EntidadCFD.FolioApprovalYear
                    ComprobanteInfo.FolioSeries = EntidadCFD.FolioSeries
                    ComprobanteInfo.FolioNumber = EntidadCFD.FolioNumber
                    ComprobanteInfo.OriginalString = EntidadCFD.OriginalString
                    ComprobanteInfo.Version = EntidadCFD.Version
                    ' Because fecha was composed with the clock time, the stored invoice date also
                    ' carries that time, not the time on OperacionInfo.InvoiceDate.
                    ComprobanteInfo.InvoiceDate = EntidadComprobante.fecha
                    ComprobanteInfo.ReceptorRfc = EntidadComprobante.Receptor.rfc
                    ComprobanteInfo.ReceptorName = EntidadComprobante.Receptor.nombre
                    ComprobanteInfo.Email = OperacionInfo.Receptor.Email
                    ComprobanteInfo.SubTotal = EntidadComprobante.subTotal
                    ComprobanteInfo.Iva = OperacionInfo.TotalIva
                    ComprobanteInfo.Total = EntidadComprobante.total
                    ' A newly stored receipt always starts as not cancelled and not sent.
                    ComprobanteInfo.IsCancelled = False
                    ComprobanteInfo.IsSent = False
                    ComprobanteInfo.OperationType = OperacionInfo.TipoComprobante.Id
                    ComprobanteInfo.OperationId = OperacionInfo.Id

                    Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                    ' Only a positive result from Save counts as success; zero or a negative value
                    ' leads to the database error below.
                    Dim Res As Integer = ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)

                    If Res > 0 Then
                        '
                        ' Incrementamos el folio
                        '
                        SeriesBAL.SetNextFolio(SerieInfo)
                        '
                        ' Marcamos la operacion como generada.
                        '
                        OperacionInfo.IsGenerated = True
                        ' The operation is given the BookId of the series it was invoiced under
                        ' before its status is written.
                        OperacionInfo.BookId = SerieInfo.BookId
                        ' This replaces the shared m_OperacionDAO member, which the
                        ' ExisteOperacion overloads read later.
                        m_OperacionDAO = New CLS_OperacionDAO()
                        m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "")
                    Else
                        Throw New Exception("Problema al guardar [CFD] en Base de Datos. Contacte a su administrador de sistemas.")
                    End If

                    Return 1

                Else
                    Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                End If
            Catch ex As System.Exception
                Throw ex
            End Try
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Looks up the operation by control number within the given series. A cancelled stored record
    ''' does not count as existing: the method returns False, sets Id to 0 and copies IsCancelled as
    ''' True, so a caller can tell "cancelled before" from "never recorded".
    ''' </summary>
    Private Function ExisteOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            Dim OperacionInDB As CLS_OperacionInfo

            OperacionInDB = m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
            ' Both conditions must hold for a match; if the lookup returns Nothing, the second
            ' test is skipped because AndAlso short-circuits.
            If Not OperacionInDB Is Nothing AndAlso Not OperacionInDB.IsCancelled Then
                ' On a match the caller's object takes over the stored Id, BookId and flags, so
                ' later code updates that stored record instead of inserting a new one.
                OperacionInfo.Id = OperacionInDB.Id
                OperacionInfo.BookId = OperacionInDB.BookId
                OperacionInfo.IsGenerated = OperacionInDB.IsGenerated
                OperacionInfo.IsCancelled = OperacionInDB.IsCancelled
                Return True
            Else
                OperacionInfo.Id = 0
                If Not OperacionInDB Is Nothing Then OperacionInfo.IsCancelled = OperacionInDB.IsCancelled
                Return False
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up the operation by its TipoComprobante and the operation's own data. Unlike the
    ''' series-based overload, any record found counts as existing, even a cancelled one, and its
    ''' flags are copied so the caller can check IsCancelled itself.
    ''' </summary>
    Private Function ExisteOperacion(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            Dim OperacionInDB As CLS_OperacionInfo

            OperacionInDB = m_OperacionDAO.GetOperacion(OperacionInfo.TipoComprobante, OperacionInfo)
            If Not OperacionInDB Is Nothing Then
                OperacionInfo.Id = OperacionInDB.Id
                OperacionInfo.BookId = OperacionInDB.BookId
                OperacionInfo.IsGenerated = OperacionInDB.IsGenerated
                OperacionInfo.IsCancelled = OperacionInDB.IsCancelled
                Return True
            Else
                ' Id 0 marks the operation as not yet stored.
                OperacionInfo.Id = 0
                If Not OperacionInDB Is Nothing Then OperacionInfo.IsCancelled = OperacionInDB.IsCancelled
                Return False
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function



End Class
