-- The subset of CFDI related to others (main list): the CFDI of the SAT master (book {0}) of origin @ORIGEN dated from
-- @FHA_INIT to @FHA_END that carry a relation, with the type of relation and the related UUID kept in the CFDI header
-- book ({1}).
SELECT M.Num_Doc, M.UUIDSAT, M.SerieSAT, M.FolioSAT, M.TipoComprobanteSAT, M.RFCEmisorSAT, M.RFCReceptorSAT, M.FechaFacturacionSAT,
       M.TotalSAT, C.CfdiRelacionadoTipoRelacionSAT AS TipoRelacion, C.CfdiRelacionadoUUIDSAT AS UUIDRelacionado
FROM [{0}] M
INNER JOIN [{1}] C ON C.UUIDSAT = M.UUIDSAT AND C.Num_Doc > 0
WHERE M.Num_Doc > 0 AND M.OrigenSAT = @ORIGEN AND CONVERT(DATE, M.FechaFacturacionSAT) BETWEEN @FHA_INIT AND @FHA_END
  AND ISNULL(C.CfdiRelacionadoUUIDSAT, '') <> ''
ORDER BY M.FechaFacturacionSAT
