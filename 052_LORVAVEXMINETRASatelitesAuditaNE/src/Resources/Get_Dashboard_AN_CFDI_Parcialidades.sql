-- {0}: the Ingreso / Egreso dashboards over the CFDI of type @TIPO downloaded from the SAT of origin @ORIGEN dated from
-- @FHA_INIT to @FHA_END: per payment method (PUE in one payment, PPD in instalments) and month, the count, the total and
-- what the payment complements have paid of it.
SELECT M.MetodoDePagoSAT AS MetodoPago, YEAR(M.FechaFacturacionSAT) AS Anio, MONTH(M.FechaFacturacionSAT) AS Mes,
       COUNT(*) AS Cantidad, SUM(M.TotalSAT) AS Total, SUM(ISNULL(P.Pagado, 0)) AS Pagado
FROM gMaestraSAT M
LEFT JOIN (SELECT IdDocumentoSAT, SUM(ImpPagadoSAT) AS Pagado FROM ComplementosPagosDoctoRelacionadoSAT
           WHERE Num_Doc > 0 GROUP BY IdDocumentoSAT) P ON P.IdDocumentoSAT = M.UUIDSAT
WHERE M.Num_Doc > 0 AND M.TipoComprobanteSAT = LEFT(@TIPO, 1) AND M.OrigenSAT = @ORIGEN
  AND CONVERT(DATE, M.FechaFacturacionSAT) BETWEEN @FHA_INIT AND @FHA_END
GROUP BY M.MetodoDePagoSAT, YEAR(M.FechaFacturacionSAT), MONTH(M.FechaFacturacionSAT)
ORDER BY 2, 3, 1
