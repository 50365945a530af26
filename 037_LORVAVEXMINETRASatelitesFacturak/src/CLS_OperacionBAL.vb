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
    Protected m_OperacionDAO As CLS_OperacionDAO
    ''' <summary>
    ''' Temporary files default to the application's startup folder unless TempPath is set.
    ''' </summary>
    Private m_TempPath As String = Application.StartupPath
    Public m_ErrorLimites As Boolean = False


    Public Property ConnectionString() As String
        Get
            Return m_OperacionDAO.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_OperacionDAO.ConnectionString = Value
        End Set
    End Property

    Public Property TempPath() As String
        Get
            Return m_TempPath
        End Get
        Set(ByVal Value As String)
            m_TempPath = Value
        End Set
    End Property
    ''' <summary>
    ''' This field is separate from m_OperacionDAO, and some methods below declare locals with the
    ''' same name.
    ''' </summary>
    Private OperacionDAO As New CLS_OperacionDAO
    Public Sub New()
        m_OperacionDAO = New CLS_OperacionDAO()
    End Sub
    Private BookSeries As New List(Of Integer)
    ''' <summary>
    ''' The series is used to find the operation by control number before the method decides whether
    ''' to insert or update.
    ''' </summary>
    Public Overridable Function Save(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            If Not ExisteOperacion(SerieInfo, OperacionInfo) Then
                Return m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
            Else
                '
                ' La operacion ya existe.
                '
                If Not OperacionInfo.IsGenerated Then
                    '
                    ' Solo actualizo la operacion
                    '
                    Return m_OperacionDAO.Update(OperacionInfo)
                Else
                    '
                    ' Operacion ya generada. 
                    '
                    Return OperacionInfo.Id
                End If
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Overridable Function ActualizarUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try

            ' The operation takes its BookId from the series, so the UUID is written to that
            ' series' book.
            OperacionInfo.BookId = SerieInfo.BookId
            Return m_OperacionDAO.UpdateUUID(OperacionInfo)
        Catch ex As System.Exception
            Throw ex
        End Try


    End Function

    Public Overridable Function Save(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            ' This lookup uses the voucher type instead of the series. Unlike the series overload,
            ' a cancelled match still counts as existing and is updated.
            If Not ExisteOperacion(OperacionInfo) Then
                '
                ' La operacion no existe, insertamos.
                '
                Return m_OperacionDAO.Insert(OperacionInfo)
            Else
                '
                ' La operacion ya existe.
                '
                Return m_OperacionDAO.Update(OperacionInfo)
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Overridable Function UpdateOperacionComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Return m_OperacionDAO.UpdateOperacionComprobante(OperacionInfo)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Overridable Function SaveTo(ByVal BookName As String, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Dim Result As Boolean = False
        Try
            ' Only the foreign-trade complement book is handled. Any other name falls through and
            ' the function returns its default value, False.
            If BookName = BusinessLayer.Complementos.CLS_ComercioExteriorBAL.BookName Then
                Return m_OperacionDAO.InsertCCE2(CType(OperacionInfo, CLS_OperacionInfo))
            End If

        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function SavePDFFile(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Return m_OperacionDAO.UpdatePDFFile(OperacionInfo)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionId As Integer) As CLS_OperacionInfo
        Try
            ' The object initializer reads Me.ConnectionString from the old DAO before the field
            ' is replaced, so the new DAO keeps the current connection string.
            m_OperacionDAO = New CLS_OperacionDAO() With {.ConnectionString = Me.ConnectionString}
            Dim OperacionInfo As New CLS_OperacionInfo()
            OperacionInfo.Id = OperacionId
            Return m_OperacionDAO.GetOperacion(SerieInfo, OperacionInfo)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function GetOperacionByComprobante(ByVal SerieInfo As CLS_SerieInfo, ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_OperacionInfo
        Try
            ' This DAO is created without the current connection string. From here on, the
            ' ConnectionString property reads whatever the new DAO holds.
            m_OperacionDAO = New CLS_OperacionDAO()
            Dim OperacionInfo As New CLS_OperacionInfo()
            OperacionInfo.Id = OperationId
            Return m_OperacionDAO.GetOperacionByComprobante(SerieInfo, OperationBookId, OperacionInfo.Id)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Llena el objeto Operacion por medio de la propiedad Comprobante de Pago de un Complemento Recibo de Pago. 
    ''' </summary>
    ''' <param name="Num_Doc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOperacionByComprobantePago(ByVal Num_Doc As String, Optional ByVal ConnString As String = "") As CLS_OperacionInfo
        Try
            m_OperacionDAO = New CLS_OperacionDAO() With {.ConnectionString = Me.ConnectionString}
            Dim OperacionInfo As New CLS_OperacionInfo()
            OperacionInfo.Id = Num_Doc
            Return m_OperacionDAO.GetOperacionByComprobantePago(Num_Doc, ConnString)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function GetOperacionesPendientesTable(Optional ByVal CamposExtra As String = "", Optional ByVal SkipSeriesId As List(Of Integer) = Nothing) As System.Data.DataTable
        Try
            m_OperacionDAO = New CLS_OperacionDAO() With {.ConnectionString = ConnectionString}
            Return m_OperacionDAO.GetOperacionesTable(False, CamposExtra, SkipSeriesId)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Devuelve las operaciones pendientes por cancelar por usuario.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOperacionesPendientesTablePorUsuario() As System.Data.DataTable
        Try
            Dim PendientesDt As System.Data.DataTable
            Dim OpColls As DataRow()
            ' The new DAO replaces the shared field without copying ConnectionString, so this and
            ' later calls use the DAO's own setting.
            m_OperacionDAO = New CLS_OperacionDAO()
            PendientesDt = m_OperacionDAO.GetOperacionesTable(False, "", Nothing)
            ' Single quotes in the user's initials are doubled so that the DataTable.Select filter
            ' stays a valid string literal.
            OpColls = PendientesDt.Select("USUARIO = '" & gUsuario.Iniciales.Trim.Replace("'", "''") & "'")
            Dim ndt As DataTable = Nothing
            ' Clone copies only the columns. When no rows match, the result is an empty table with
            ' the same schema as the pending list.
            ndt = PendientesDt.Clone
            Dim row As DataRow

            For Each row In OpColls
                ndt.ImportRow(row)
            Next row
            Return ndt

        Catch ex As System.Exception
            Throw ex
        End Try

    End Function

    Public Function GetLastOperacion(ByVal serie As String) As Integer
        Try
            m_OperacionDAO = New CLS_OperacionDAO()
            Return m_OperacionDAO.GetLastOperacion(serie)
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    '
    ' Funcion fuera de uso. Manejar funcion CreateCfdWithLorvavexLibrary
    '
    <Obsolete("Funcion fuera de uso. Manejar funcion CreateCfdWithLorvavexLibrary", False)>
    Public Overridable Function GeneraCFD(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim SeriesBAL As New BusinessLayer.CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo

            SerieInfo = SeriesBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)

            ' The voucher type is checked first because the signing step and the saved record both
            ' read TipoComprobante.
            If OperacionInfo.TipoComprobante Is Nothing Then
                Throw New Exception("No se ha especificado TIPO de OPERACION.")
            End If

            If SerieInfo Is Nothing Then
                '
                ' Serie no especificada.
                '
                Throw New Exception("No se ha especificado [SERIE] para la factura.")
            End If

            ' Or evaluates every operand. This is harmless here because SerieInfo was checked for
            ' Nothing just above. The series must be active and have both an approval number and
            ' an approval year greater than zero.
            If Not SerieInfo.Active Or SerieInfo.ApprovalNumber <= 0 Or SerieInfo.ApprovalYear <= 0 Then
                '
                ' Debe existir la serie
                '
                Throw New Exception("La serie indicada [" & SerieInfo.Serie & "] no es una serie valida")
            End If

            ' Folios are exhausted once NextFolio passes LastFolio. For example, with LastFolio
            ' 100 and NextFolio 101 the call fails, while NextFolio 100 still passes.
            If SerieInfo.NextFolio > SerieInfo.LastFolio Then
                Throw New Exception("No hay folios disponibles para la serie [" & SerieInfo.Serie & "]. Favor de verificar su serie.")
            End If

            '
            ' Obtenemos un certificado Activo.
            '
            Dim CertificadoBAL As New CLS_CertificadoBAL
            Dim CertificadoInfo As CLS_CertificadoInfo

            ' The certificate is looked up for the invoice date rather than for today, so
            ' back-dated invoices use the certificate active on that date.
            CertificadoInfo = CertificadoBAL.GetCertificadoActivo(OperacionInfo.InvoiceDate)

            If CertificadoInfo Is Nothing Then
                Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
            End If

            Dim EntidadCertificate As New Scisa.eFact.BusinessObjects.Certificate
            EntidadCertificate.Active = CertificadoInfo.Active
            EntidadCertificate.Data = CertificadoInfo.Data
            EntidadCertificate.SerialNumber = CertificadoInfo.SerialNumber
            EntidadCertificate.ValidFrom = CertificadoInfo.ValidFrom
            EntidadCertificate.ValidTo = CertificadoInfo.ValidTo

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
            ' The date part comes from the invoice date and the time part from the current clock.
            ' For example, an invoice dated on the 5th and generated at 14:30:10 is stamped on the
            ' 5th at 14:30:10.
            EntidadComprobante.fecha = New Date(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
            EntidadComprobante.condicionesDePago = OperacionInfo.CondicionesPago
            EntidadComprobante.descuento = OperacionInfo.DescuentoImporte
            EntidadComprobante.formaDePago = OperacionInfo.FormaPago
            EntidadComprobante.metodoDePago = OperacionInfo.MetodoPago
            EntidadComprobante.motivoDescuento = OperacionInfo.MotivoDescuento
            EntidadComprobante.subTotal = OperacionInfo.Subtotal
            EntidadComprobante.total = OperacionInfo.TotalImporte
            ' IIf evaluates both branches. Any type other than Ingreso, not only Egreso, is sent
            ' as Egreso.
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

                ' Sign may return Nothing. That case is turned into the retry message below
                ' instead of a null reference.
                EntidadCFD = Scisa.eFact.Cryptography.Signer.Sign(EntidadCertificate, EntidadFolios, EntidadComprobante)
                Dim ComprobanteInfo As CLS_ComprobanteInfo
                If Not EntidadCFD Is Nothing Then
                    ComprobanteInfo = New CLS_ComprobanteInfo

                    ComprobanteInfo.CertificateSerialNumber = EntidadCFD.CertificateSerialNumber
                    ComprobanteInfo.CFDXML = EntidadCFD.CFDXML
                    ComprobanteInfo.DigitalSeal = EntidadCFD.DigitalSeal
                    ComprobanteInfo.FolioApprovalNumber = EntidadCFD.FolioApprovalNumber
                    ComprobanteInfo.FolioApprovalYear = EntidadCFD.FolioApprovalYear
                    ComprobanteInfo.FolioSeries = EntidadCFD.FolioSeries
                    ComprobanteInfo.FolioNumber = EntidadCFD.FolioNumber
                    ComprobanteInfo.OriginalString = EntidadCFD.OriginalString
                    ComprobanteInfo.Version = EntidadCFD.Version
                    ComprobanteInfo.InvoiceDate = EntidadComprobante.fecha
                    ComprobanteInfo.ReceptorRfc = EntidadComprobante.Receptor.rfc
                    ComprobanteInfo.ReceptorName = EntidadComprobante.Receptor.nombre
                    ComprobanteInfo.Email = OperacionInfo.Receptor.Email
                    ComprobanteInfo.SubTotal = EntidadComprobante.subTotal
                    ComprobanteInfo.Iva = OperacionInfo.TotalIva
                    ComprobanteInfo.Total = EntidadComprobante.total
                    ComprobanteInfo.IsCancelled = False
                    ComprobanteInfo.IsSent = False
                    ComprobanteInfo.OperationType = OperacionInfo.TipoComprobante.Id
                    ComprobanteInfo.OperationId = OperacionInfo.Id

                    Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
                    ' The voucher is saved before the folio moves, and a result of zero or less
                    ' aborts the method.
                    Dim Res As Integer = ComprobanteBAL.Save(ComprobanteInfo, Date.MinValue)

                    ' The folio is advanced and the operation marked generated only after the
                    ' voucher row is saved with a positive result. A failed save therefore leaves
                    ' the folio unused.
                    If Res > 0 Then
                        '
                        ' Incrementamos el folio
                        '
                        SeriesBAL.SetNextFolio(SerieInfo)
                        '
                        ' Marcamos la operacion como generada.
                        '
                        OperacionInfo.IsGenerated = True
                        OperacionInfo.BookId = SerieInfo.BookId
                        ' A fresh DAO replaces the shared field before the status update, and its
                        ' ConnectionString is not copied from the previous one.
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
    Private Function ExisteOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            Dim OperacionInDB As CLS_OperacionInfo

            OperacionInDB = m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
            ' A cancelled operation counts as not existing, so Save inserts a new record for the
            ' same control number instead of updating the cancelled one.
            If Not OperacionInDB Is Nothing AndAlso Not OperacionInDB.IsCancelled Then
                ' These assignments write the stored Id, BookId and flags back into the caller's
                ' object. Save depends on them: Update and the generated check both read
                ' OperacionInfo after this call.
                OperacionInfo.Id = OperacionInDB.Id
                OperacionInfo.BookId = OperacionInDB.BookId
                OperacionInfo.IsGenerated = OperacionInDB.IsGenerated
                OperacionInfo.IsCancelled = OperacionInDB.IsCancelled
                Return True
            Else
                OperacionInfo.Id = 0
                ' On a cancelled match the Id is reset to 0 but IsCancelled stays True, so the
                ' caller can tell a cancelled operation from one that was never found.
                If Not OperacionInDB Is Nothing Then OperacionInfo.IsCancelled = OperacionInDB.IsCancelled
                Return False
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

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
                OperacionInfo.Id = 0
                If Not OperacionInDB Is Nothing Then OperacionInfo.IsCancelled = OperacionInDB.IsCancelled
                Return False
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
        ' The update succeeds when the DAO reports a nonzero result.
        Return (m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "") <> 0)
    End Function

    Public Function UpdateFolioPolizaCXC(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EsCancelacion As Boolean) As Boolean
        ' EsCancelacion is passed through to the DAO. The result is True when the DAO reports a
        ' nonzero count.
        Return (m_OperacionDAO.UpdateFolioPolizaCXC(OperacionInfo, EsCancelacion) <> 0)
    End Function

    Public Function CheckIfBookExists() As Boolean
        Dim ExisteProceso As Boolean = True
        Dim NO_ExisteProceso As Boolean = False
        Dim Res As Boolean = True
        Dim BookName As String
        Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
        Dim Series As List(Of CLS_SerieInfo)
        Try
            Dim anio As String
            Series = SerieBAL.GetSeriesComprobantes

            ' This is the last two digits of the current year.
            anio = Mid(Format(Now.Year, "0#"), 3, 2)
            For Each SerieInfo As CLS_SerieInfo In Series
                Dim objBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                BookName = objBook.GetBookName(SerieInfo.BookId)
                If objBook.ChkifBookExists(BookName) Then
                    ' And-ing into Res gives True only if every series has its book. An empty
                    ' series list returns True.
                    Res = Res And (ExisteProceso)
                Else
                    Res = Res And (NO_ExisteProceso)
                End If
            Next

            Return Res
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function CreateOperacionBook() As Integer
        Dim Res As Integer
        Dim BookName As String
        Dim OperacionDAO As New CLS_OperacionDAO
        Try
            Dim Fields() As String
            Dim Mes As String
            Dim Anio As String
            Dim TiposComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TiposComprobante As List(Of CLS_TipoComprobanteInfo)


            TiposComprobante = TiposComprobanteBAL.GetTiposComprobante()
            ' Format with "0#" keeps all four digits of the year. The book name is therefore the
            ' DAO prefix, the numeric voucher type, the full year and the two-digit month. For
            ' example, type 1 in March gives the prefix followed by "1", the year and "03".
            Anio = Format(Now.Year, "0#")

            For Each TipoImpresionInfo As CLS_TipoComprobanteInfo In TiposComprobante
                Dim Cliente As Integer = 1
                ' The loop runs for months 1 through 12, creating twelve books for each voucher
                ' type.
                Do
                    Mes = Format(Cliente, "0#")
                    Fields = {CLS_OperacionDAO.BookName, CStr(CType(TipoImpresionInfo.TipoCfd, Integer)), Anio, Mes}
                    BookName = String.Format("{0}{1}{2}{3}", Fields)
                    Dim Book As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                    ' Existing books are left in place, so running this again only creates the
                    ' missing months.
                    If Not Book.ChkifBookExists(BookName) Then
                        Res = CreateBook(BookName, String.Format("Prefacturas de {0} de {1}",
                                                                 PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Cliente),
                                                                 Now.Year),
                                         True, False, 370, Me.ConnectionString)
                    End If
                    ' Res is not reset for each month. When a book already exists, the field check
                    ' depends on the result of the last CreateBook call made in this run.
                    If Res > 0 Then
                        OperacionDAO.CheckFields(BookName)
                    End If
                    Cliente = Cliente + 1
                Loop While Cliente <= 12
            Next

            ' Only the last CreateBook result is returned. If no book was created, the return
            ' value is 0.
            Return Res
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function CheckFields() As Integer
        Dim Res As Integer
        Dim OperacionDAO As CLS_OperacionDAO
        Dim BookName As String
        Dim Series As List(Of CLS_SerieInfo)
        Try
            '
            ' Objetos de apoyo.
            '
            Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
            Series = SerieBAL.GetSeriesComprobantes
            OperacionDAO = New CLS_OperacionDAO
            Dim Anio = Mid(Format(Now.Year, "0#"), 3, 2)
            '
            ' Revisamos cada serie en un libro.
            '
            For Each SerieInfo As CLS_SerieInfo In Series
                '
                ' Obtenemos el nombre del libro de la serie.
                '
                Dim objBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                BookName = objBook.GetBookName(SerieInfo.BookId)
                ' Retention series are skipped. Res holds only the last checked book's result, and
                ' it is 0 when no series qualifies.
                If Not SerieInfo.IsRetencion Then
                    Res = OperacionDAO.CheckFields(BookName)
                End If
            Next

            Return Res
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function AlterTableFieldsOperacion() As Integer
        Dim Res As Integer
        Dim OperacionDAO As CLS_OperacionDAO
        Dim BookName As String
        Dim Series As List(Of CLS_SerieInfo)


        Try
            '
            ' Objetos de apoyo.
            '
            Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
            Series = SerieBAL.GetSeriesComprobantes
            OperacionDAO = New CLS_OperacionDAO
            Dim Anio = Mid(Format(Now.Year, "0#"), 3, 2)
            '
            ' Revisamos cada serie en un libro.
            '
            For Each SerieInfo As CLS_SerieInfo In Series
                '
                ' Obtenemos el nombre del libro de la serie.
                '
                Dim objBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                BookName = objBook.GetBookName(SerieInfo.BookId)
                ' Both column changes run for every series book. The returned value reflects only
                ' the last IvaPct call.
                Res = OperacionDAO.AlterTableFieldDescuentoPct(BookName)
                Res = OperacionDAO.AlterTableFieldIvaPct(BookName)
            Next

            Return Res

        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    Public Function GetOperacionTableSchema() As DataTable
        Try
            m_OperacionDAO = New CLS_OperacionDAO()
            Return m_OperacionDAO.GetOperacionTableSchema()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetOperacionDetailTableSchema() As DataTable
        Try
            m_OperacionDAO = New CLS_OperacionDAO()
            Return m_OperacionDAO.GetOperacionDetailTableSchema()
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Modifica la plantilla default para incluir datos nuevos
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Modifico la plantilla las veces que sea necesario</remarks>
    Public Function GetConfigurationIvaEnDetalle(ByVal BookId As Integer) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim [Structure] As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
        Try
            ' A BookId of zero or less is rejected. A template whose Id is not positive makes the
            ' method return Nothing instead of throwing.
            If BookId > 0 Then

                Dim Book As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim BookInfo = Book.GetBook(BookId)
                Dim TextTemp As New CoreFoundation.eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

                If TextTemp.Id > 0 Then
                    Dim FieldCol As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection = TextTemp.Fields
                    With FieldCol
                        ' The discount percent is made visible and editable, with a default of 0
                        ' and tab position 56.
                        With .GetField("PorcDstoDet", "D"c)

                            .DefaultValue = 0
                            .Hide = False
                            .isMandatory = False
                            .Read_Only = False
                            .TabIndex = 56

                        End With
                        ' The IVA amount is made visible, mandatory and read-only, with a default
                        ' of 0 and tab position 64, so the user cannot type it.
                        With .GetField("CantIVADet", "D"c)
                            .DefaultValue = 0
                            .Hide = False
                            .isMandatory = True
                            .Read_Only = True
                            .TabIndex = 64

                        End With

                        ' The structure is built only after both fields are changed, so it carries
                        ' the modified template.
                        [Structure] = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure("eFacturas", BookInfo, "", TextTemp)
                    End With
                End If
            Else
                Throw New Exception("No encontré el book especificado.")
            End If
        Catch ex As Exception


            Dim Err As String = String.Format("CLS_OperacionBAL.GetConfigurationIvaEnDetalle: {0}", ex.Message)
            Console.WriteLine(Err)
            ' The message is prefixed with the method name. A new exception is thrown, so callers
            ' see the wrapped message rather than the original exception type.
            Throw New Exception(Err)

        End Try
        Return [Structure]
    End Function


End Class
