-- The control numbers of the SAT's metadata (book {1}) that square with the SAT viewer: for the company (book {0}) and
-- the CFDI of type @TIPO issued (@ORIGEN 'Clientes') or received by it from @FHA_INIT to @FHA_END, the VIGENTES, the
-- CANCELADOS and the TOTAL, count and amount.
SELECT SUM(CASE WHEN X.Estatus = 1 THEN 1 ELSE 0 END) AS VIGENTES, SUM(CASE WHEN X.Estatus = 1 THEN 0 ELSE 1 END) AS CANCELADOS,
       COUNT(*) AS TOTAL, SUM(CASE WHEN X.Estatus = 1 THEN X.Monto ELSE 0 END) AS MONTO_VIGENTES, SUM(X.Monto) AS MONTO_TOTAL
FROM [{1}] X
WHERE X.Num_Doc > 0 AND X.EfectoComprobante = @TIPO AND CONVERT(DATE, X.FechaEmision) BETWEEN @FHA_INIT AND @FHA_END
  AND (CASE WHEN @ORIGEN = 'Clientes' THEN X.RfcEmisor ELSE X.RfcReceptor END) = (SELECT MAX(C.Rfc) FROM [{0}] C WHERE C.Num_Doc > 0)
