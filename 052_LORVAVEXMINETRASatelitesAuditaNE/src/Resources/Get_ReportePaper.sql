-- SP_Audi_ReportesPaper: Paper's report of the SAP records (book MaestraSAP, written in place of TEMP_MaestraPaper)
-- beside what the SAT holds: the invoice (SAT master, gMaestraSAT) and the payment (payment complements, PagosPago and
-- DocRel). Dated by @CampoFecha (the SAP registration date of the invoice, CfdiFechaRegistroSAP, or of the payment)
-- from @FHAINI to @FHAFIN; @RFCBusqueda, @UUIDBusqueda and @NumRegistroBusqueda narrow it (empty: any), the UUID and the
-- registration number being the payment's when @TIPOUUID / @TIPOREGBUS is PAGO. @Tipo PAGOS lists the records with a
-- payment only; @Usuario is the user who runs it. CLS_Reports_BAL writes the books' tables in place of the names.
CREATE PROCEDURE SP_Audi_ReportesPaper
    @FHAINI NVARCHAR(20), @FHAFIN NVARCHAR(20), @CampoFecha NVARCHAR(50), @RFCBusqueda NVARCHAR(20), @UUIDBusqueda NVARCHAR(50),
    @NumRegistroBusqueda NVARCHAR(50), @Tipo NVARCHAR(20), @Usuario NVARCHAR(50) = NULL, @TIPOUUID NVARCHAR(20) = NULL,
    @TIPOREGBUS NVARCHAR(20) = NULL
AS
SELECT P.DocumentCode, P.ReceptionDate, P.VendorNumber, P.VendorName, P.VendorRFC, P.CfdiUUID, P.CfdiMontoTotal, P.CfdiMoneda,
       P.CfdiNumRegistroSAP, P.CfdiFechaRegistroSAP, P.PaymentUUID, P.PaymentMontoTotal, P.PaymentNumRegistroSAP,
       P.PaymentFechaRegistroSAP, S.TotalSAT AS CfdiTotalSAT, S.EstatusSAT AS CfdiEstatusSAT,
       CASE WHEN S.Num_Doc IS NULL THEN 'NO' ELSE 'SI' END AS CfdiEnSAT,
       (SELECT SUM(D.ImpPagadoSAT) FROM DocRel D WHERE D.IdDocumentoSAT = P.CfdiUUID AND D.Num_Doc > 0) AS PagadoSAT,
       CASE WHEN EXISTS (SELECT 1 FROM gMaestraSAT X INNER JOIN PagosPago Y ON Y.OperacionIdSAT = X.Num_Doc
                         WHERE X.UUIDSAT = P.PaymentUUID AND X.Num_Doc > 0) THEN 'SI' ELSE 'NO' END AS PagoEnSAT
FROM TEMP_MaestraPaper P
LEFT JOIN gMaestraSAT S ON S.UUIDSAT = P.CfdiUUID AND S.Num_Doc > 0
WHERE P.Num_Doc > 0
  AND CONVERT(DATE, CASE WHEN @CampoFecha = 'CfdiFechaRegistroSAP' THEN P.CfdiFechaRegistroSAP
                         WHEN @CampoFecha = 'PaymentFechaRegistroSAP' THEN P.PaymentFechaRegistroSAP ELSE P.ReceptionDate END)
      BETWEEN CONVERT(DATE, @FHAINI) AND CONVERT(DATE, @FHAFIN)
  AND (ISNULL(@RFCBusqueda, '') = '' OR P.VendorRFC = @RFCBusqueda)
  AND (ISNULL(@UUIDBusqueda, '') = '' OR (CASE WHEN @TIPOUUID = 'PAGO' THEN P.PaymentUUID ELSE P.CfdiUUID END) = @UUIDBusqueda)
  AND (ISNULL(@NumRegistroBusqueda, '') = ''
       OR (CASE WHEN @TIPOREGBUS = 'PAGO' THEN P.PaymentNumRegistroSAP ELSE P.CfdiNumRegistroSAP END) = @NumRegistroBusqueda)
  AND (ISNULL(@Tipo, '') <> 'PAGOS' OR ISNULL(P.PaymentUUID, '') <> '')
ORDER BY P.ReceptionDate
