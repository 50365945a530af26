-- The comparison of the ERP's payments with the payment CFDI downloaded from the SAT of origin @ORIGEN dated in month
-- @MES of year @ANIO: each SAT payment beside the ERP's payment with its UUID (book PagosERP), and whether it stands.
SELECT M.UUIDSAT, M.RFCEmisorSAT, M.RFCReceptorSAT, M.FechaPagoSAT, M.MontoPagoSAT AS MontoSAT,
       E.MontoPago AS MontoERP, E.ReferenciaERP, CASE WHEN E.Num_Doc IS NULL THEN 'NO' ELSE 'SI' END AS EnERP
FROM gMaestraSAT M
LEFT JOIN PagosERP E ON E.UUIDPago = M.UUIDSAT AND E.Num_Doc > 0
WHERE M.Num_Doc > 0 AND M.TipoComprobanteSAT = 'P' AND M.OrigenSAT = @ORIGEN
  AND YEAR(M.FechaPagoSAT) = @ANIO AND MONTH(M.FechaPagoSAT) = @MES
ORDER BY M.FechaPagoSAT
