-- ComprobantesPendientesAImportarMetadatos: the SAT's metadata (book @GMETADATOS) of month @MES of year @ANIO whose CFDI
-- is not yet in the SAT master (@GMAESTRA), by UUID. CLS_CuadresGlobales_BAL writes the books' tables (and, run
-- directly, the year and month) in place of the names beginning with @.
SELECT X.Uuid, X.RfcEmisor, X.NombreEmisor, X.RfcReceptor, X.NombreReceptor, X.FechaEmision, X.Monto, X.EfectoComprobante, X.Estatus
FROM [@GMETADATOS] X
WHERE X.Num_Doc > 0 AND YEAR(X.FechaEmision) = @ANIO AND MONTH(X.FechaEmision) = @MES
  AND NOT EXISTS (SELECT 1 FROM [@GMAESTRA] S WHERE S.UUIDSAT = X.Uuid AND S.Num_Doc > 0)
ORDER BY X.FechaEmision
