' Builds an invoice operation (CLS_OperacionInfo) from a record read through the generic SQL
' interface, records the outcome of a saved payment, and passes checks on paid amounts to a
' data-access object. SetValuesToOperationEventos copies the record's fields, then sets three
' things: the payment account for PPD operations, the recipient email, and the list of related
' CFDI UUIDs. SavePrePago runs a fixed sequence after a payment operation has been stored:
' interface feedback, messages, optional printing, saving the payment rows, and a status update.
' The m_GenericInterfaseDAO field is created on first use and then reused by every call on the
' same instance.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Created lazily inside SetValuesToOperationEventos, and only when a PPD operation needs
        ''' its account looked up by description. Later calls on this instance reuse the same
        ''' object.
        ''' </summary>
        Private m_GenericInterfaseDAO As DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO
        ''' <summary>
        ''' Fills the OperationInfo passed in and returns that same object, so the caller's instance
        ''' is changed in place. The general configuration is loaded again on every call.
        ''' </summary>
        Public Function SetValuesToOperationEventos(ByVal SQLOperacionInfo As EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo) As CLS_OperacionInfo
            Dim generalConfig As New CLS_GeneralConfigBAL
            Dim generalConfigInfo As New CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
            ' The loaded configuration is used only to supply the default payment account for PPD
            ' operations below.
            generalConfigInfo = generalConfig.LoadGeneralConfiguracion
            OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
            OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber
            OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
            OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
            OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
            OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
            OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago
            ' Only PPD operations get a payment account. The configured default is used first. If
            ' it is empty or shorter than 10 characters, the account is looked up through the DAO
            ' instead. For example, a configured value of "1105" (4 characters) is replaced by the
            ' lookup result.
            If OperationInfo.MetodoPago = CMetodoPago.PPD Then
                OperationInfo.CveCtaContablePago = generalConfigInfo.CuentaPagoDefault
                If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 10 Then
                    If m_GenericInterfaseDAO Is Nothing Then m_GenericInterfaseDAO = New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO()
                    OperationInfo.CveCtaContablePago = CStr(m_GenericInterfaseDAO.GetCuentaByDescripcion(Cadena.CtaContablePorPagoCadena))
                End If

                ' GenPago is set to True only when an account was found. It is never set to False
                ' here, so any earlier value is kept when no account was found.
                If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then
                    OperationInfo.GenPago = True
                End If
            End If
            OperationInfo.MotivoDescuento = SQLOperacionInfo.MotivoDescuento
            OperationInfo.Moneda = SQLOperacionInfo.Moneda
            OperationInfo.Paridad = SQLOperacionInfo.Paridad
            OperationInfo.NumeroOrden = SQLOperacionInfo.NumeroOrden
            OperationInfo.NumeroControl = SQLOperacionInfo.NumeroControl
            OperationInfo.NumeroRemision = SQLOperacionInfo.NumeroRemision
            ' The operation's issuing place (ExpedidoEn) comes from the record's Sucursal field.
            OperationInfo.ExpedidoEn = SQLOperacionInfo.Sucursal
            'Cliente
            OperationInfo.Receptor = SQLOperacionInfo.Receptor
            'Embarque
            OperationInfo.EntregarA = SQLOperacionInfo.EntregarA
            'Condiciones Generales
            OperationInfo.Impresiones = SQLOperacionInfo.Impresiones

            OperationInfo.Subtotal = SQLOperacionInfo.Subtotal
            OperationInfo.DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento
            OperationInfo.DescuentoImporte = SQLOperacionInfo.DescuentoImporte
            OperationInfo.IvaRetenido = SQLOperacionInfo.IvaRetenido
            OperationInfo.IsrRetenido = SQLOperacionInfo.IsrRetenido
            OperationInfo.IepsImporte = SQLOperacionInfo.IepsImporte
            OperationInfo.IepsPorciento = SQLOperacionInfo.IepsPorciento
            OperationInfo.TasaIva = SQLOperacionInfo.TasaIva
            OperationInfo.TotalIva = SQLOperacionInfo.TotalIva
            OperationInfo.TotalImporte = SQLOperacionInfo.TotalImporte

            OperationInfo.ISHPorciento = SQLOperacionInfo.ISHPorciento
            OperationInfo.ISHImporte = SQLOperacionInfo.ISHImporte
            'Comentarios
            OperationInfo.Observaciones1 = SQLOperacionInfo.Observaciones1
            OperationInfo.Observaciones2 = SQLOperacionInfo.Observaciones2
            OperationInfo.Observaciones3 = SQLOperacionInfo.Observaciones3
            OperationInfo.Observaciones4 = SQLOperacionInfo.Observaciones4
            OperationInfo.Observaciones5 = SQLOperacionInfo.Observaciones5
            OperationInfo.Observaciones6 = SQLOperacionInfo.Observaciones6
            OperationInfo.Observaciones7 = SQLOperacionInfo.Observaciones7
            OperationInfo.Observaciones8 = SQLOperacionInfo.Observaciones8
            OperationInfo.Observaciones9 = SQLOperacionInfo.Observaciones9
            OperationInfo.Observaciones10 = SQLOperacionInfo.Observaciones10
            OperationInfo.Observaciones11 = SQLOperacionInfo.Observaciones11
            OperationInfo.Observaciones12 = SQLOperacionInfo.Observaciones12
            OperationInfo.Observaciones13 = SQLOperacionInfo.Observaciones13
            OperationInfo.Observaciones14 = SQLOperacionInfo.Observaciones14
            OperationInfo.Observaciones15 = SQLOperacionInfo.Observaciones15
            OperationInfo.Observaciones16 = SQLOperacionInfo.Observaciones16
            OperationInfo.Observaciones17 = SQLOperacionInfo.Observaciones17
            OperationInfo.Observaciones18 = SQLOperacionInfo.Observaciones18
            OperationInfo.Observaciones19 = SQLOperacionInfo.Observaciones19
            OperationInfo.Observaciones20 = SQLOperacionInfo.Observaciones20
            OperationInfo.Observaciones21 = SQLOperacionInfo.Observaciones21
            OperationInfo.Observaciones22 = SQLOperacionInfo.Observaciones22
            OperationInfo.Observaciones23 = SQLOperacionInfo.Observaciones23
            OperationInfo.Observaciones24 = SQLOperacionInfo.Observaciones24
            OperationInfo.Observaciones25 = SQLOperacionInfo.Observaciones25
            'Extras
            OperationInfo.ExtraNumerico1 = SQLOperacionInfo.ExtraNumerico1
            OperationInfo.ExtraNumerico2 = SQLOperacionInfo.ExtraNumerico2
            OperationInfo.ExtraNumerico3 = SQLOperacionInfo.ExtraNumerico3
            OperationInfo.ExtraNumerico4 = SQLOperacionInfo.ExtraNumerico4
            OperationInfo.ExtraNumerico5 = SQLOperacionInfo.ExtraNumerico5
            OperationInfo.ExtraNumerico6 = SQLOperacionInfo.ExtraNumerico6
            OperationInfo.ExtraNumerico7 = SQLOperacionInfo.ExtraNumerico7
            OperationInfo.ExtraNumerico8 = SQLOperacionInfo.ExtraNumerico8
            OperationInfo.ExtraNumerico9 = SQLOperacionInfo.ExtraNumerico9
            OperationInfo.ExtraNumerico10 = SQLOperacionInfo.ExtraNumerico10
            'LOGO CLIENTE
            OperationInfo.PDFFile = SQLOperacionInfo.PDFFile

            'Detalle
            OperationInfo.Detalle = SQLOperacionInfo.Detalle
            OperationInfo.TipoComprobante = SQLOperacionInfo.TipoComprobante

            ' One tax entry is built from the record's IVA rate and total and appended to
            ' Impuestos. Impuestos must already exist. Calling this method twice on the same
            ' OperationInfo appends a second entry.
            Dim Impuesto As New CLS_ImpuestoInfo
            Impuesto.Tasa = SQLOperacionInfo.TasaIva
            Impuesto.Importe = SQLOperacionInfo.TotalIva
            OperationInfo.Impuestos.Add(Impuesto)
            OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago
            OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
            OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
            OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
            OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal
            'Libro
            OperationInfo.BookId = SQLOperacionInfo.Serie.BookId

            OperationInfo.Complemento = SQLOperacionInfo.Complemento
            'Campo adicional para la conexion
            OperationInfo.cxcFolioPolizaCanc = 0
            OperationInfo.CCE = SQLOperacionInfo.CCE

            ' Email rules: an empty email becomes the system default mail, or an empty string if
            ' no default is set. An email equal to the default is left as it is. Any other email
            ' is rewritten with the MailInQueue format, and the copy-to part is added only when a
            ' default mail exists. String.Compare here is case-sensitive, so an email that differs
            ' from the default only in letter case is still rewritten. Receptor must not be
            ' Nothing.
            If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
                OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(MOD_General.gSystemConfig.DefaultMail), MOD_General.gSystemConfig.DefaultMail, String.Empty)
            Else
                If String.Compare(OperationInfo.Receptor.Email, MOD_General.gSystemConfig.DefaultMail) <> 0 Then
                    OperationInfo.Receptor.Email = String.Format(Cadena.MailInQueue, OperationInfo.Receptor.Email, If(Not String.IsNullOrEmpty(MOD_General.gSystemConfig.DefaultMail), String.Format(Cadena.InvoiceSendCopyTo, MOD_General.gSystemConfig.DefaultMail), String.Empty))
                End If
            End If

            'Se define para el acuse de facturas CFD 3.3
            OperationInfo.Version = SQLOperacionInfo.Version
            'Se define el UsoCFDI CFD33
            OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
            'Numero identificador de cliente; facturak glogal por documento 16-04-2019
            OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
            'Residencia fiscal; facturak global por documento 25-10-2019
            OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal

            'Se llena la informacion del CFDI Relacionado
            OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado
            ' Related UUIDs are processed only when both a relation type and a UUID text are
            ' present. Otherwise UUIDCFDIRelacionado keeps whatever value the OperationInfo
            ' already had.
            If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) AndAlso Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) AndAlso SQLOperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                Dim UUIDsRelacionados As New List(Of String)

                ' The text is split on commas and the entries are not trimmed. A space next to a
                ' comma therefore stays in the entry and counts toward its length.
                UUIDsRelacionados = SQLOperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                Dim UUIDCFDIRelacionado As String = String.Empty
                Dim Series As List(Of Integer)
                Dim xUUID As String
                For Each item In UUIDsRelacionados
                    ' An entry shorter than 36 characters is treated as a control number. It is
                    ' resolved to a UUID by searching the series returned by GetSeriesBookId, and
                    ' a new DAO is created for each such entry. An entry of 36 or more characters
                    ' is copied as is. For example, "A12,<36-character UUID>" yields the looked-up
                    ' UUID for "A12" followed by the second entry.
                    If item.Length < 36 Then
                        Dim oOperacionInfoDAO As New CLS_OperacionDAO With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                        Series = oOperacionInfoDAO.GetSeriesBookId()

                        xUUID = CStr(oOperacionInfoDAO.GetUUIDByNoControl(item, Series))
                        If Not String.IsNullOrEmpty(xUUID) Then
                            ' A control number that resolves to nothing is skipped, not kept. The
                            ' first value is appended bare, and each later value goes through the
                            ' SeparadorPunto format, which puts the separator in front of it.
                            UUIDCFDIRelacionado &= If(UUIDCFDIRelacionado = String.Empty, xUUID, String.Format(Cadena.Diagnostic.SeparadorPunto, xUUID))
                        End If
                    Else
                        UUIDCFDIRelacionado &= If(UUIDCFDIRelacionado = String.Empty, item, String.Format(Cadena.Diagnostic.SeparadorPunto, item))
                    End If
                Next
                OperationInfo.UUIDCFDIRelacionado = UUIDCFDIRelacionado
            End If

            ' If no UUID remains, the relation type is cleared so that no relation type is left
            ' without UUIDs. In VB, comparing Nothing to String.Empty with = is True, so a Nothing
            ' value also clears it.
            If OperationInfo.UUIDCFDIRelacionado = String.Empty Then OperationInfo.TipoRelacionCFDIRelacionado = String.Empty

            Return OperationInfo
        End Function


        ''' <summary>
        ''' Called after a payment operation has been stored. It marks the interface record as
        ''' processed without error, saves that feedback, and posts a success message. It then
        ''' prints the pre-invoice if the system configuration asks for it, saves the payment rows,
        ''' links them to the operation, and posts a final message.
        ''' </summary>
        Public Function SavePrePago(ByVal m_GenericOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo,
                                   ByVal m_InterfaseDAO As DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO,
                                   ByVal m_OperationBAL As CLS_OperacionBAL, ByVal PagoList As List(Of CLS_Pago),
                                   ByVal RecepcionPagosBAL As CLS_RecepcionPagosBAL,
                                   ByVal OperationPago As CLS_OperacionInfo,
                                   ByVal MessageRow As DataRow, ByVal ID_Op_Pago As Integer) As Object

            m_GenericOperationInfo.IsError = False
            m_GenericOperationInfo.FacturakProcesado = True
            m_InterfaseDAO.UpdateFeedBackPagoInfo(m_GenericOperationInfo)
            MOD_Interfase.SetNewMensaje(MessageRow, 1, True, "La póliza fue guardada satisfactoriamente.")
            If MOD_General.gSystemConfig.AutoPrintPreInvoice = True Then
                m_OperationBAL.PrintPrefactura(OperationPago)
            End If
            'Actualiza los datos de la nueva tabla de pagos
            PagoList(0).Id = RecepcionPagosBAL.Save(PagoList)
            PagoList(0).IsGenerated = "True"
            'Se le agrego el ID
            RecepcionPagosBAL.UpdatePagoGen(PagoList(0), OperationPago.Id, OperationPago.Serie.BookId, OperationPago.Id)
            'Actualiza el status del Pago Generado
            If ID_Op_Pago > 0 Then
                OperationPago.Id = ID_Op_Pago
                OperationPago.IsGenerated = False
                m_OperationBAL.UpdateStatusGenerado(OperationPago)
            End If
            ' Posts the final message with code 888, after the success message with code 1 posted
            ' earlier in this method.
            MOD_Interfase.SetNewMensaje(MessageRow, 888, False, "El pago ha sido generado correctamente.")
        End Function

        ''' <summary>
        ''' Passes the UUID, previous amount, per-invoice amount, receipt amount and invoice id to
        ''' GetValidaCantidadesPagadas and returns its string unchanged. MontoPagadoRecibido is not
        ''' passed on.
        ''' </summary>
        Private Function ValidaCantidadesPagadas(ByVal Uuid As String, ByVal MontoPagadoRecibido As Decimal, ByVal MontoPagadoPreviamente As Decimal, ByVal MontoCadaFacturaLigada As Decimal, ByVal monto_recibo As Decimal, ByVal ID_Factura As Integer) As String
            Try
                Dim dao = New CLS_RecepcionPagosDAO
                Dim resultado = dao.GetValidaCantidadesPagadas(Uuid, MontoPagadoPreviamente, MontoCadaFacturaLigada, monto_recibo, ID_Factura)
                Return resultado
            Catch ex As Exception
                ' Callers receive a plain Exception that carries only the original message. The
                ' original exception type and inner details are not kept.
                Throw New Exception(ex.Message)
            End Try
        End Function
    End Class
End Namespace
