-- ANALISIS_DESCARGADO: the count of the CFDI of the SAT master (gMaestraSAT) issued (@DIRECCION_CFDI 'Emitidos') or
-- received by the company @RFC from @FHA_INICIAL to @FHA_FINAL, by type and status, for the analysis of what was
-- downloaded. @LICENCIA is the project's licence, which the analysis reports back.
SELECT @LICENCIA AS Licencia, @RFC AS RFC, @DIRECCION_CFDI AS Direccion, TipoComprobanteSAT AS Tipo,
       CASE WHEN CanceladoSAT = 1 THEN 'Cancelado' ELSE 'Vigente' END AS Estatus, COUNT(*) AS Cantidad, SUM(TotalSAT) AS Total
FROM gMaestraSAT
WHERE Num_Doc > 0 AND CONVERT(DATE, FechaFacturacionSAT) BETWEEN @FHA_INICIAL AND @FHA_FINAL
  AND ((@DIRECCION_CFDI = 'Emitidos' AND RFCEmisorSAT = @RFC) OR (@DIRECCION_CFDI <> 'Emitidos' AND RFCReceptorSAT = @RFC))
GROUP BY TipoComprobanteSAT, CASE WHEN CanceladoSAT = 1 THEN 'Cancelado' ELSE 'Vigente' END
