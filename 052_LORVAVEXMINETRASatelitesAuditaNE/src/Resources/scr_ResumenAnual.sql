-- AuditaNet_ResumenAnual: per month of year @ANIO, the CFDI downloaded from the SAT of origin @ORIGEN (Clientes or
-- Proveedores) by type: count, subtotal, VAT and total; the cancelled ones apart. @INICIALES is the user's initials.
SELECT MONTH(FechaFacturacionSAT) AS Mes, TipoComprobanteSAT AS Tipo, COUNT(*) AS Cantidad,
       SUM(SubtotalSAT) AS Subtotal, SUM(IvaSAT) AS Iva, SUM(TotalSAT) AS Total,
       SUM(CASE WHEN CanceladoSAT = 1 THEN 1 ELSE 0 END) AS Cancelados
FROM gMaestraSAT
WHERE Num_Doc > 0 AND YEAR(FechaFacturacionSAT) = @ANIO AND OrigenSAT = @ORIGEN
GROUP BY MONTH(FechaFacturacionSAT), TipoComprobanteSAT
ORDER BY MONTH(FechaFacturacionSAT), TipoComprobanteSAT
