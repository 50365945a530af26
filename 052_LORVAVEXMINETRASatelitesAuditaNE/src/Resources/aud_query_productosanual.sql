-- The annual products report: per product (key and description of the CFDI lines downloaded from the SAT) and month
-- of year @ANIO, for origin @ORIGEN, the quantity and amount.
SELECT D.ClaveProdServSAT AS Clave, D.DescripcionSAT AS Descripcion, MONTH(M.FechaFacturacionSAT) AS Mes,
       SUM(D.CantidadSAT) AS Cantidad, SUM(D.ImporteSAT) AS Importe
FROM gMaestraSAT M
INNER JOIN gComprobanteSATENC C ON C.UUIDSAT = M.UUIDSAT AND C.Num_Doc > 0
INNER JOIN gComprobanteSATENC_DET D ON D.ComprobanteIdSAT = C.Num_Doc AND D.Num_Doc > 0
WHERE M.Num_Doc > 0 AND YEAR(M.FechaFacturacionSAT) = @ANIO AND M.OrigenSAT = @ORIGEN
GROUP BY D.ClaveProdServSAT, D.DescripcionSAT, MONTH(M.FechaFacturacionSAT)
ORDER BY 1, 3
