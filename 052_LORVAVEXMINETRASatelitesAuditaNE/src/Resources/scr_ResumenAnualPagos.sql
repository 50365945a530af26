-- AuditaNet_ResumenAnualPagos: per month of year @ANIO, the payment CFDI (type P) downloaded from the SAT of origin
-- @ORIGEN: count and amount paid, dated by the payment (@FECHAPAGO = 1) or by the CFDI. The general configuration's
-- table (gGeneralConfigTableName) names the company. @INICIALES is the user's initials.
SELECT (SELECT MAX(RFC) FROM gGeneralConfigTableName) AS RFC,
       MONTH(CASE WHEN @FECHAPAGO = 1 THEN FechaPagoSAT ELSE FechaFacturacionSAT END) AS Mes,
       COUNT(*) AS Cantidad, SUM(MontoPagoSAT) AS Monto
FROM gMaestraSAT
WHERE Num_Doc > 0 AND TipoComprobanteSAT = 'P' AND OrigenSAT = @ORIGEN
  AND YEAR(CASE WHEN @FECHAPAGO = 1 THEN FechaPagoSAT ELSE FechaFacturacionSAT END) = @ANIO
GROUP BY MONTH(CASE WHEN @FECHAPAGO = 1 THEN FechaPagoSAT ELSE FechaFacturacionSAT END)
ORDER BY 2
