-- The dashboards of CFDI use (general, and the incidences): the CFDI downloaded from the SAT of origin @ORIGEN dated from
-- @FHA_INIT to @FHA_END per CFDI use: count and total; with @MODO = 1 only those whose use does not fit the regime
-- @MI_REGIMEN (the company's), i.e. not the general use G03 nor the payroll use CN01.
SELECT ReceptorUsoCFDISAT AS UsoCFDI, COUNT(*) AS Cantidad, SUM(TotalSAT) AS Total
FROM gMaestraSAT
WHERE Num_Doc > 0 AND OrigenSAT = @ORIGEN AND CONVERT(DATE, FechaFacturacionSAT) BETWEEN @FHA_INIT AND @FHA_END
  AND (@MODO <> 1 OR (ISNULL(ReceptorUsoCFDISAT, '') NOT IN ('G03', 'CN01') AND ISNULL(@MI_REGIMEN, '') <> ''))
GROUP BY ReceptorUsoCFDISAT
ORDER BY 2 DESC
