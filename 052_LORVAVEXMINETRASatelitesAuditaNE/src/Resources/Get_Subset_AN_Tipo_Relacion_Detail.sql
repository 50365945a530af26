-- The subset of CFDI related to others (detail): for the CFDI headers (book {0}) of origin @ORIGEN that carry a
-- relation, the related CFDI as the SAT master (book {1}) holds it.
SELECT C.UUIDSAT, C.CfdiRelacionadoTipoRelacionSAT AS TipoRelacion, R.UUIDSAT AS UUIDRelacionado, R.SerieSAT, R.FolioSAT,
       R.TipoComprobanteSAT, R.FechaFacturacionSAT, R.TotalSAT, R.EstatusSAT
FROM [{0}] C
INNER JOIN [{1}] R ON R.UUIDSAT = C.CfdiRelacionadoUUIDSAT AND R.Num_Doc > 0
INNER JOIN [{1}] M ON M.UUIDSAT = C.UUIDSAT AND M.Num_Doc > 0 AND M.OrigenSAT = @ORIGEN
WHERE C.Num_Doc > 0
