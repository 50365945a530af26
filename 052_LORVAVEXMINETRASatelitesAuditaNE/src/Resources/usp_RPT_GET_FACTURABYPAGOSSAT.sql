-- usp_RPT_GET_FACTURABYPAGOSSAT: the payments the SAT holds for one invoice (@UUID, the related document of the
-- payment complements). CLS_Reports_BAL writes the tables of the payments' books in place of PAGPAGSAT and
-- PAGDOCRELSAT, and of the SAT master in place of GMAESTRASAT.
CREATE PROCEDURE usp_RPT_GET_FACTURABYPAGOSSAT
    @UUID NVARCHAR(50)
AS
SELECT M.UUIDSAT AS UUIDPago, M.SerieSAT AS SeriePago, M.FolioSAT AS FolioPago, P.FechaPagoSAT, P.FormaDePagoPSAT,
       P.MonedaPSAT, D.NumParcialidadSAT, D.ImpSaldoAntSAT, D.ImpPagadoSAT, D.ImpSaldoInsolutoSAT
FROM PAGDOCRELSAT D
INNER JOIN PAGPAGSAT P ON P.Num_Doc = D.OperacionIdSAT AND P.Num_Doc > 0
INNER JOIN GMAESTRASAT M ON M.Num_Doc = P.OperacionIdSAT AND M.Num_Doc > 0
WHERE D.Num_Doc > 0 AND D.IdDocumentoSAT = @UUID
ORDER BY P.FechaPagoSAT
