-- Guardata_ComprobantesConPagoLineal: the payment complements of a year and month, one row per
-- document each payment relates, with the payment and the document paid.
-- Questions: @ANIO, @MES (month number). @TABLEMAESTRA, @TABLEPAGO and @TABLEDOCTORELACIONADO are
-- replaced by the tables of the master book and of the complements' payments and related documents.
SELECT G.Origen, G.UUID AS UUIDPago, G.Serie AS SeriePago, G.Folio AS FolioPago, G.RFCEmisor, G.RazonSocialEmisor, G.RFCReceptor, G.RazonSocialReceptor,
       P.FechaPago, P.FormaDePagoP, P.MonedaP, P.TipoCambioP, P.Monto, P.NumOperacion,
       R.IdDocumento AS UUIDDocumento, R.Serie, R.Folio, R.MonedaDR, R.MetodoDePagoDR, R.NumParcialidad, R.ImpSaldoAnt, R.ImpPagado, R.ImpSaldoInsoluto
FROM @TABLEPAGO P
INNER JOIN @TABLEMAESTRA G ON G.Num_Doc = P.OperacionId
INNER JOIN @TABLEDOCTORELACIONADO R ON R.OperacionId = P.Num_Doc AND R.Num_Doc > 0
WHERE P.Num_Doc > 0 AND ISNULL(G.Cancelado, 0) = 0 AND YEAR(P.FechaPago) = @ANIO AND MONTH(P.FechaPago) = @MES
ORDER BY P.FechaPago, G.UUID
