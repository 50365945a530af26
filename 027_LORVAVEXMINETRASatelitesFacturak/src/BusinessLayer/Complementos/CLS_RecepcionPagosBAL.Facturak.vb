Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
    ''' <summary>
    ''' The members Facturak's code calls on the payments' business class that Guardata's pieces lack:
    ''' the immediate payment of an invoice, the payment operation and the payment books (in the
    ''' form Facturak's own complement class, CLS_ComplementosPagosBAL, holds them), and the reports
    ''' of payments its installers register.
    ''' </summary>
    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' The payment that settles an invoice at once: its whole total, with the invoice as its one
        ''' related document (balance before, paid, nothing left). Not stored: Save stores it.
        ''' </summary>
        Public Function InsPagoInmediato(ByVal Operation As CLS_OperacionInfo) As CLS_Pago
            Dim Pago As New CLS_Pago With {
                .FechaPago = CStr(Operation.FechaFactura), .FormaDePagoP = Operation.FormaPago, .MonedaP = Operation.Moneda,
                .TipoCambioP = CStr(Operation.Paridad), .Monto = CStr(Operation.TotalImporte), .IsGenerated = "0",
                .RFC = Operation.Receptor.Rfc, .ComprobanteId = CStr(Operation.CfdId), .ComprobanteBookId = CStr(Operation.CfdBookId),
                .IDCliente = Operation.IDCliente}
            Pago.Documentos.Add(New CLS_DoctoRelacionado With {
                .IdDocumento = Operation.UUID, .Serie = Operation.FolioSerie, .Folio = Operation.FolioNumber,
                .MonedaDR = Operation.Moneda, .TipoCambioDR = Operation.Paridad, .MetodoDePagoDR = Operation.MetodoPago,
                .ImpSaldoAnt = Operation.TotalImporte, .ImpPagado = Operation.TotalImporte, .ImpSaldoInsoluto = 0})
            Return Pago
        End Function

        ''' <summary>The in-memory operation of a payment CFDI (serie P) for the receiver; the related CFDI's UUID, when given, is the sixth argument.</summary>
        Public Function CreateOperacionPago(ByVal CodigoPostal As String, ByVal RFC As String, ByVal RazonSocial As String, ByVal ResidenciaFiscal As String,
                                            ByVal NumRegIdTrib As String, ByVal UUIDCFDIRelacionado As String, ByVal TipoRelacion As String,
                                            ByVal CfdiRelacionados As Object, ByVal UsoCFDI As String) As CLS_OperacionInfo
            Return New Business.CLS_ComplementosPagosBAL().CreateOperacionPago(CodigoPostal, RFC, RazonSocial, ResidenciaFiscal, NumRegIdTrib, UUIDCFDIRelacionado)
        End Function

        Public Function GetBookStructure4(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return New Business.CLS_ComplementosPagosBAL().GetBookStructure4(AssemblyName)
        End Function

        Public Function GetBookStructure5(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return New Business.CLS_ComplementosPagosBAL().GetBookStructure5(AssemblyName)
        End Function

        Public Function GetBookStructure6(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return New Business.CLS_ComplementosPagosBAL().GetBookStructure6(AssemblyName)
        End Function

        ' The reports of payments the installers register, each run by the payments' report procedure
        ' named in the map of the satellite's stored procedures.
        Public Function RepSubConPagos() As Integer
            Return GetOrCreatePaymentsReport(NameOf(RepSubConPagos), "EXEC SP_RPT_PAGOS_SUB")
        End Function

        Public Function RepSubFacPagos() As Integer
            Return GetOrCreatePaymentsReport(NameOf(RepSubFacPagos), "EXEC SP_RPT_Fact_Pagos")
        End Function

        Public Function RepSubConPagosAlmacenDrogas() As Integer
            Return GetOrCreatePaymentsReport(NameOf(RepSubConPagosAlmacenDrogas), "EXEC SP_RPT_PAGOS_SUB2")
        End Function

        Public Function RepSubConFACPAG_AlmacenDrogas() As Integer
            Return GetOrCreatePaymentsReport(NameOf(RepSubConFACPAG_AlmacenDrogas), "EXEC SP_RPT_PAGOS")
        End Function

        Public Function RepSubPagosRecibidos() As Integer
            Return GetOrCreatePaymentsReport(NameOf(RepSubPagosRecibidos), "EXEC SP_VALIDANET_PAGOS_RECIBIDOS")
        End Function

        Public Function RepSubFacPagosRecibidos() As Integer
            Return GetOrCreatePaymentsReport(NameOf(RepSubFacPagosRecibidos), "EXEC SP_VALIDANET_FACTURASXPAGOS_RECIBIDOS")
        End Function

        ''' <summary>The report of that name, registered with its statement when there is none; its Id.</summary>
        Private Function GetOrCreatePaymentsReport(ByVal Name As String, ByVal Statement As String) As Integer
            Dim ReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBal.GetReport(Name)
            If Report IsNot Nothing AndAlso Report.Id > 0 Then Return Report.Id
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo With {
                .Name = Name, .Description = Name, .SQLStatement = Statement,
                .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Interno}
            Return ReportBal.Save(Report, New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo))
        End Function
    End Class
End Namespace
