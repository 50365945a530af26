-- AuditaNet_ReporteDevoluciónIVASAT: for the VAT refund, the payments dated from @FHAINI to @FHAFIN with the documents
-- they settle, the VAT of each document and the accounting entry generated for it. CLS_Reports_BAL writes the books'
-- tables in place of @PagosERP@ (the SAT master), @CompPagosPago@, @PagosDoctoRelacionado@, @GCOMPROBANTE@ and
-- @PolizasSAT@.
SELECT M.UUIDSAT AS UUIDPago, M.RFCEmisorSAT, M.RazonSocialEmisorSAT, P.FechaPagoSAT, P.MontoSAT,
       D.IdDocumentoSAT AS UUIDFactura, D.ImpPagadoSAT, C.IvaSAT, C.TotalSAT,
       CASE WHEN C.TotalSAT <> 0 THEN D.ImpPagadoSAT * C.IvaSAT / C.TotalSAT ELSE 0 END AS IvaPagado,
       (SELECT MAX(Z.Num_Doc) FROM [@PolizasSAT@] Z WHERE Z.UUID = M.UUIDSAT) AS Poliza
FROM [@PagosERP@] M
INNER JOIN [@CompPagosPago@] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0
INNER JOIN [@PagosDoctoRelacionado@] D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0
LEFT JOIN [@GCOMPROBANTE@] C ON C.UUIDSAT = D.IdDocumentoSAT AND C.Num_Doc > 0
WHERE M.Num_Doc > 0 AND CONVERT(DATE, P.FechaPagoSAT) BETWEEN @FHAINI AND @FHAFIN
ORDER BY P.FechaPagoSAT
