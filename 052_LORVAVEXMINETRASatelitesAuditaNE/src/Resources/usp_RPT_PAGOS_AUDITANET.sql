-- usp_RPT_PAGOS_AUDITANET: the SAT's payment complements paid between @FHAINI and @FHAFIN, one row per invoice
-- each settles, with the ERP payment of that invoice when there is one (CLS_PagosERP_DAL.CargarPagosSAT).
CREATE PROCEDURE usp_RPT_PAGOS_AUDITANET @FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30)
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT M.UUIDSAT AS UUIDPago, M.RFCEmisorSAT, M.RFCReceptorSAT, M.OrigenSAT, P.FechaPagoSAT AS FechaPago, '
        + N'P.FormaDePagoPSAT AS FormaDePago, P.MonedaPSAT AS Moneda, P.MontoSAT AS Monto, D.IdDocumentoSAT AS UUIDFactura, '
        + N'D.NumParcialidadSAT AS Parcialidad, D.ImpSaldoAntSAT AS SaldoAnterior, D.ImpPagadoSAT AS ImportePagado, '
        + N'D.ImpSaldoInsolutoSAT AS SaldoInsoluto, CASE WHEN E.UUIDFactura IS NULL THEN 0 ELSE 1 END AS ExisteERP '
        + N'FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
        + N'INNER JOIN [' + @Docto + N'] D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0 '
        + N'LEFT JOIN [' + @Erp + N'] E ON E.UUIDFactura = D.IdDocumentoSAT AND E.Num_Doc > 0 '
        + N'WHERE M.Num_Doc > 0 AND P.FechaPagoSAT BETWEEN @FHAINI AND @FHAFIN ORDER BY P.FechaPagoSAT'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30)', @FHAINI, @FHAFIN
END
