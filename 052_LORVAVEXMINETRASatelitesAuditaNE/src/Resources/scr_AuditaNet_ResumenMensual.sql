-- AuditaNet_ResumenMensual: the CFDI downloaded from the SAT of origin @ORIGEN in month @MES of year @ANIO, by type and
-- counterpart: count, subtotal, VAT and total. @INICIALES is the user's initials.
SELECT TipoComprobanteSAT AS Tipo, CASE WHEN OrigenSAT = 'Clientes' THEN RFCReceptorSAT ELSE RFCEmisorSAT END AS RFC,
       MAX(CASE WHEN OrigenSAT = 'Clientes' THEN RazonSocialReceptorSAT ELSE RazonSocialEmisorSAT END) AS RazonSocial,
       COUNT(*) AS Cantidad, SUM(SubtotalSAT) AS Subtotal, SUM(IvaSAT) AS Iva, SUM(TotalSAT) AS Total
FROM gMaestraSAT
WHERE Num_Doc > 0 AND YEAR(FechaFacturacionSAT) = @ANIO AND MONTH(FechaFacturacionSAT) = @MES AND OrigenSAT = @ORIGEN
GROUP BY TipoComprobanteSAT, CASE WHEN OrigenSAT = 'Clientes' THEN RFCReceptorSAT ELSE RFCEmisorSAT END
ORDER BY 1, 2
