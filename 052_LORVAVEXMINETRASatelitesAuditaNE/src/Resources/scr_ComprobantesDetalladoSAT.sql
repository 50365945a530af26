-- Comprobantes_Con_Detalle_SAT: the CFDI downloaded from the SAT dated from @FHAINI to @FHAFIN, of origin @ORIGEN and
-- type @TIPO, issuer @RFC_EMISOR and receiver @RFC_RECEPTOR (empty: any), one row per line, with the payments'
-- amount. CLS_Reports_BAL writes the books' tables in place of GMAESTRASAT, GCOMPROBANTESATENC, GCOMPROBANTESATDET
-- and COMPLEMENTOSPAGOSPAGOSAT.
SELECT M.UUIDSAT, M.SerieSAT, M.FolioSAT, M.TipoComprobanteSAT, M.RFCEmisorSAT, M.RazonSocialEmisorSAT, M.RFCReceptorSAT,
       M.RazonSocialReceptorSAT, M.FechaFacturacionSAT, M.TotalSAT, D.ClaveProdServSAT, D.DescripcionSAT, D.CantidadSAT,
       D.ValorUnitarioSAT, D.ImporteSAT, D.Tras_ImporteSAT, D.Ret_ImporteSAT,
       (SELECT SUM(P.MontoSAT) FROM COMPLEMENTOSPAGOSPAGOSAT P WHERE P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0) AS MontoPagos
FROM GMAESTRASAT M
LEFT JOIN GCOMPROBANTESATENC C ON C.UUIDSAT = M.UUIDSAT AND C.Num_Doc > 0
LEFT JOIN GCOMPROBANTESATDET D ON D.ComprobanteIdSAT = C.Num_Doc AND D.Num_Doc > 0
WHERE M.Num_Doc > 0 AND CONVERT(DATE, M.FechaFacturacionSAT) BETWEEN @FHAINI AND @FHAFIN AND M.OrigenSAT = @ORIGEN
  AND M.TipoComprobanteSAT = @TIPO AND (ISNULL(@RFC_EMISOR, '') = '' OR M.RFCEmisorSAT = @RFC_EMISOR)
  AND (ISNULL(@RFC_RECEPTOR, '') = '' OR M.RFCReceptorSAT = @RFC_RECEPTOR)
ORDER BY M.FechaFacturacionSAT, M.UUIDSAT
