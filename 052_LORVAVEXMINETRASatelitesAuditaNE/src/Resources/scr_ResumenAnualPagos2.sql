-- AuditaNet_ResumenAnualPagos2: per month of year @ANIO and currency, the payment CFDI (type P) downloaded from the SAT
-- of origin @ORIGEN: count and amount paid, dated by the payment (@FECHAPAGO = 1) or by the CFDI, the cancelled ones
-- apart. The general configuration's table (gGeneralConfigTableName) names the company. @INICIALES: user's initials.
SELECT (SELECT MAX(RFC) FROM gGeneralConfigTableName) AS RFC,
       MONTH(CASE WHEN @FECHAPAGO = 1 THEN FechaPagoSAT ELSE FechaFacturacionSAT END) AS Mes, MonedaSAT AS Moneda,
       COUNT(*) AS Cantidad, SUM(MontoPagoSAT) AS Monto,
       SUM(CASE WHEN CanceladoSAT = 1 THEN MontoPagoSAT ELSE 0 END) AS MontoCancelado
FROM gMaestraSAT
WHERE Num_Doc > 0 AND TipoComprobanteSAT = 'P' AND OrigenSAT = @ORIGEN
  AND YEAR(CASE WHEN @FECHAPAGO = 1 THEN FechaPagoSAT ELSE FechaFacturacionSAT END) = @ANIO
GROUP BY MONTH(CASE WHEN @FECHAPAGO = 1 THEN FechaPagoSAT ELSE FechaFacturacionSAT END), MonedaSAT
ORDER BY 2, 3
