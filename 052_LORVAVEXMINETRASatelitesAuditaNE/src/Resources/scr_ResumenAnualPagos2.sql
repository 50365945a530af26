-- AuditaNet_ResumenAnualPagos2: per month of year @ANIO and currency, the payment CFDI (type P) downloaded from the SAT
-- of origin @ORIGEN: count and amount paid, the cancelled ones apart, dated by the payment (@FECHAPAGO = 1) or by the
-- CFDI (0); without an answer, as the general configuration's date type (TipoFecha of gGeneralConfigTableName) says.
-- @INICIALES is the user's initials.
SELECT MONTH(CASE WHEN C.PorPago = 1 THEN M.FechaPagoSAT ELSE M.FechaFacturacionSAT END) AS Mes, M.MonedaSAT AS Moneda,
       COUNT(*) AS Cantidad, SUM(M.MontoPagoSAT) AS Monto,
       SUM(CASE WHEN M.CanceladoSAT = 1 THEN M.MontoPagoSAT ELSE 0 END) AS MontoCancelado
FROM gMaestraSAT M
CROSS JOIN (SELECT CASE WHEN ISNULL(@FECHAPAGO, CASE WHEN MAX(TipoFecha) = 'FechaPago' THEN 1 ELSE 0 END) = 1 THEN 1 ELSE 0 END AS PorPago
            FROM gGeneralConfigTableName) C
WHERE M.Num_Doc > 0 AND M.TipoComprobanteSAT = 'P' AND M.OrigenSAT = @ORIGEN
  AND YEAR(CASE WHEN C.PorPago = 1 THEN M.FechaPagoSAT ELSE M.FechaFacturacionSAT END) = @ANIO
GROUP BY MONTH(CASE WHEN C.PorPago = 1 THEN M.FechaPagoSAT ELSE M.FechaFacturacionSAT END), M.MonedaSAT
ORDER BY 1, 2
