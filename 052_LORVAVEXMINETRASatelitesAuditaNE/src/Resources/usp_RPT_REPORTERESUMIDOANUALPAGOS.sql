-- usp_RPT_REPORTERESUMIDOANUALPAGOS: the SAT's payment complements of origin @ORIGEN paid in year @ANIO, summed
-- by month (CLS_PagosERP_DAL.CargarReporteAnualResumido): the number of payments and the amount paid each month.
CREATE PROCEDURE usp_RPT_REPORTERESUMIDOANUALPAGOS @ANIO INT, @ORIGEN NVARCHAR(20)
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT MONTH(P.FechaPagoSAT) AS Mes, COUNT(P.Num_Doc) AS Pagos, SUM(CAST(P.MontoSAT AS DECIMAL(18,6))) AS Monto '
        + N'FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
        + N'WHERE M.Num_Doc > 0 AND M.OrigenSAT = @ORIGEN AND YEAR(P.FechaPagoSAT) = @ANIO '
        + N'GROUP BY MONTH(P.FechaPagoSAT) ORDER BY MONTH(P.FechaPagoSAT)'
    EXEC sp_executesql @Sql, N'@ANIO INT, @ORIGEN NVARCHAR(20)', @ANIO, @ORIGEN
END
