-- {0}: the Ingreso / Egreso dashboards over the CFDI of type @TIPO downloaded from the SAT of origin @ORIGEN dated from
-- @FHA_INIT to @FHA_END: per payment method (PUE in one payment, PPD in instalments) and month, the count, the total and
-- what the payment complements have paid of it.
SELECT MetodoDePagoSAT AS MetodoPago, YEAR(FechaFacturacionSAT) AS Anio, MONTH(FechaFacturacionSAT) AS Mes,
       COUNT(*) AS Cantidad, SUM(TotalSAT) AS Total,
       SUM((SELECT SUM(D.ImpPagadoSAT) FROM ComplementosPagosDoctoRelacionadoSAT D WHERE D.IdDocumentoSAT = M.UUIDSAT AND D.Num_Doc > 0)) AS Pagado
FROM gMaestraSAT M
WHERE Num_Doc > 0 AND TipoComprobanteSAT = LEFT(@TIPO, 1) AND OrigenSAT = @ORIGEN
  AND CONVERT(DATE, FechaFacturacionSAT) BETWEEN @FHA_INIT AND @FHA_END
GROUP BY MetodoDePagoSAT, YEAR(FechaFacturacionSAT), MONTH(FechaFacturacionSAT)
ORDER BY 2, 3, 1
