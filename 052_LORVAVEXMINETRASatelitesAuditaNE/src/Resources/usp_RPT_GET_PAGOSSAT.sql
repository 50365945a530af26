-- usp_RPT_GET_PAGOSSAT: the payments of one payment CFDI downloaded from the SAT (@UUID), with the documents each
-- settles. CLS_Reports_BAL writes the tables of the payments' books in place of PAGPAGSAT and PAGDOCRELSAT, and of the
-- SAT master in place of the master's name.
CREATE PROCEDURE usp_RPT_GET_PAGOSSAT
    @UUID NVARCHAR(50)
AS
SELECT M.UUIDSAT, P.FechaPagoSAT, P.FormaDePagoPSAT, P.MonedaPSAT, P.MontoSAT,
       D.IdDocumentoSAT, D.SerieSAT, D.FolioSAT, D.NumParcialidadSAT, D.ImpSaldoAntSAT, D.ImpPagadoSAT, D.ImpSaldoInsolutoSAT
FROM gMaestraSAT M
INNER JOIN PAGPAGSAT P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0
INNER JOIN PAGDOCRELSAT D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0
WHERE M.Num_Doc > 0 AND M.UUIDSAT = @UUID
