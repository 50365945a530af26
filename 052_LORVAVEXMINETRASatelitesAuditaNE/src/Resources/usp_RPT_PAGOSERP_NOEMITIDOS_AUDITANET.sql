-- usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET: the ERP payments of origin @TIPO paid between @FHAINI and @FHAFIN
-- for which the SAT holds no payment complement (CLS_PagosERP_DAL.CargarReportePagosNoTimbrados).
CREATE PROCEDURE usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET @FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @TIPO NVARCHAR(20)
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
        + N'WHERE E.Num_Doc > 0 AND (@FHAINI = '''' OR E.FechaPago BETWEEN @FHAINI AND @FHAFIN) ' + N'AND E.OrigenComprobante = @TIPO AND D.IdDocumentoSAT IS NULL ORDER BY E.FechaPago'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @TIPO NVARCHAR(20)', @FHAINI, @FHAFIN, @TIPO
END
