-- usp_CONCILIACIONMANUAL_GETPENDIENTES: the ERP payments of origin @TIPO still to reconcile by hand: those whose invoice
-- no SAT payment complement settles (the manual reconciliation's pending list).
CREATE PROCEDURE usp_CONCILIACIONMANUAL_GETPENDIENTES @TIPO NVARCHAR(20)
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT E.* '
        + N'FROM [' + @Erp + N'] E '
        + N'LEFT JOIN [' + @Docto + N'] D ON D.IdDocumentoSAT = E.UUIDFactura AND D.Num_Doc > 0 '
        + N'LEFT JOIN [' + @Pago + N'] P ON P.Num_Doc = D.OperacionIdSAT AND P.Num_Doc > 0 '
        + N'LEFT JOIN gMaestraSAT M ON M.Num_Doc = P.OperacionIdSAT AND M.Num_Doc > 0 '
        + N'WHERE E.Num_Doc > 0 AND E.OrigenComprobante = @TIPO AND D.IdDocumentoSAT IS NULL ORDER BY E.FechaPago'
    EXEC sp_executesql @Sql, N'@TIPO NVARCHAR(20)', @TIPO
END
