-- usp_CONCILIACIONMANUAL_GETSUGERENCIAS: the SAT payment complements that may settle a pending ERP payment of RFC @RFC: the
-- payments between that RFC and the company, the closest amounts to @MONTO first (the manual reconciliation's suggestions).
CREATE PROCEDURE usp_CONCILIACIONMANUAL_GETSUGERENCIAS @RFC NVARCHAR(20), @MONTO DECIMAL(18,6)
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT M.UUIDSAT AS UUIDPago, M.RFCEmisorSAT, M.RFCReceptorSAT, P.FechaPagoSAT AS FechaPago, P.MontoSAT AS Monto, '
        + N'D.IdDocumentoSAT AS UUIDFactura, D.ImpPagadoSAT AS ImportePagado '
        + N'FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
        + N'INNER JOIN [' + @Docto + N'] D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0 '
        + N'WHERE M.Num_Doc > 0 AND (M.RFCEmisorSAT = @RFC OR M.RFCReceptorSAT = @RFC) '
        + N'ORDER BY ABS(CAST(D.ImpPagadoSAT AS DECIMAL(18,6)) - @MONTO)'
    EXEC sp_executesql @Sql, N'@RFC NVARCHAR(20), @MONTO DECIMAL(18,6)', @RFC, @MONTO
END
