-- The dashboard of income and expenses by product or service key: per key of the CFDI lines downloaded from the SAT of
-- origin @ORIGEN dated from @FECHAINICIAL to @FECHAFINAL, the count of lines and the amount.
SELECT D.ClaveProdServSAT AS ClaveProdServ, MAX(D.DescripcionSAT) AS Descripcion, COUNT(*) AS Cantidad, SUM(D.ImporteSAT) AS Importe
FROM gMaestraSAT M
INNER JOIN gComprobanteSATENC C ON C.UUIDSAT = M.UUIDSAT AND C.Num_Doc > 0
INNER JOIN gComprobanteSATENC_DET D ON D.ComprobanteIdSAT = C.Num_Doc AND D.Num_Doc > 0
WHERE M.Num_Doc > 0 AND M.OrigenSAT = @ORIGEN AND CONVERT(DATE, M.FechaFacturacionSAT) BETWEEN @FECHAINICIAL AND @FECHAFINAL
GROUP BY D.ClaveProdServSAT
ORDER BY 4 DESC
