-- SP_RPT_PAGOSAUDITANET: the payments the company issued (payment complements of the CFDI downloaded from the SAT
-- whose origin is Clientes) dated in month @MES of year @AN_ACT, one row per document each payment settles. The
-- tables of the payments' books are the catalogue's (dbMAESTRA). CLS_RecepcionPagosDAO writes the digits of the
-- year and the month in place of @AN_ACT and @MES.
DECLARE @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
SET @Sql = N'SELECT M.UUIDSAT AS UUIDPago, M.SerieSAT AS SeriePago, M.FolioSAT AS FolioPago, M.RFCReceptorSAT AS RFCCliente, '
    + N'M.RazonSocialReceptorSAT AS Cliente, P.FechaPagoSAT AS FechaPago, P.FormaDePagoPSAT AS FormaDePago, P.MonedaPSAT AS Moneda, '
    + N'P.MontoSAT AS Monto, D.IdDocumentoSAT AS UUIDFactura, D.SerieSAT AS Serie, D.FolioSAT AS Folio, D.NumParcialidadSAT AS Parcialidad, '
    + N'D.ImpSaldoAntSAT AS SaldoAnterior, D.ImpPagadoSAT AS ImportePagado, D.ImpSaldoInsolutoSAT AS SaldoInsoluto '
    + N'FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
    + N'INNER JOIN [' + @Docto + N'] D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0 '
    + N'WHERE M.Num_Doc > 0 AND M.OrigenSAT = ''Clientes'' AND YEAR(P.FechaPagoSAT) = @AN_ACT AND MONTH(P.FechaPagoSAT) = @MES '
    + N'ORDER BY P.FechaPagoSAT, M.UUIDSAT'
EXEC sp_executesql @Sql
