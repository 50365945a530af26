-- Productos del proveedor: the products (key and description of the lines of the CFDI downloaded from the SAT) that the
-- supplier @RFC sold to the company, with quantity and amount.
SELECT D.ClaveProdServSAT AS Clave, D.DescripcionSAT AS Descripcion, SUM(D.CantidadSAT) AS Cantidad, SUM(D.ImporteSAT) AS Importe
FROM gComprobanteSATENC C
INNER JOIN gComprobanteSATENC_DET D ON D.ComprobanteIdSAT = C.Num_Doc AND D.Num_Doc > 0
WHERE C.Num_Doc > 0 AND C.EmisorRFCSAT = @RFC
GROUP BY D.ClaveProdServSAT, D.DescripcionSAT
ORDER BY 4 DESC
