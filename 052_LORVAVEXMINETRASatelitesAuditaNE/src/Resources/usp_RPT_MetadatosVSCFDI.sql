-- MetadatosVSCFDI: per month (months' book @MESES) of year @ANIO, the SAT's metadata (book @GMETADATOS) beside the CFDI
-- imported into the SAT master (@GMAESTRASAT), issued and received, for the project @PROYECTO. CLS_CuadresGlobales_BAL
-- writes the books' tables, and the project (and, run directly, the year) in place of the names beginning with @.
SELECT @PROYECTO AS Proyecto, M.NumeroMes, M.NombreMes,
       (SELECT COUNT(*) FROM [@GMETADATOS] X WHERE X.Num_Doc > 0 AND YEAR(X.FechaEmision) = @ANIO AND MONTH(X.FechaEmision) = M.NumeroMes) AS Metadatos,
       (SELECT COUNT(*) FROM [@GMAESTRASAT] S WHERE S.Num_Doc > 0 AND S.OrigenSAT = 'Clientes' AND YEAR(S.FechaFacturacionSAT) = @ANIO AND MONTH(S.FechaFacturacionSAT) = M.NumeroMes) AS CFDIEmitidos,
       (SELECT COUNT(*) FROM [@GMAESTRASAT] S WHERE S.Num_Doc > 0 AND S.OrigenSAT = 'Proveedores' AND YEAR(S.FechaFacturacionSAT) = @ANIO AND MONTH(S.FechaFacturacionSAT) = M.NumeroMes) AS CFDIRecibidos
FROM [@MESES] M
WHERE M.Num_Doc > 0
ORDER BY M.NumeroMes
