-- usp_REPORTEPARCIALIDADESPAGOS: the SAT's payment complements' partial payments, one row per invoice and
-- partiality with the balance before and after it (CLS_PagoConciliado_DAL runs it by name, without parameters).
CREATE PROCEDURE usp_REPORTEPARCIALIDADESPAGOS
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT D.IdDocumentoSAT AS UUIDFactura, D.NumParcialidadSAT AS Parcialidad, M.UUIDSAT AS UUIDPago, '
        + N'P.FechaPagoSAT AS FechaPago, D.ImpSaldoAntSAT AS SaldoAnterior, D.ImpPagadoSAT AS ImportePagado, D.ImpSaldoInsolutoSAT AS SaldoInsoluto '
        + N'FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
        + N'INNER JOIN [' + @Docto + N'] D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0 '
        + N'WHERE M.Num_Doc > 0 ORDER BY D.IdDocumentoSAT, D.NumParcialidadSAT'
    EXEC sp_executesql @Sql
END
