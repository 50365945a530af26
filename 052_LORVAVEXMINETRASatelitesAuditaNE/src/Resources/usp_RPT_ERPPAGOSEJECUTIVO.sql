-- usp_RPT_ERPPAGOSEJECUTIVO: the executive summary of the ERP payments of origin @ORIGEN paid between @FHAINI and
-- @FHAFIN (CLS_PagosERP_DAL.CargarReporteEjecutivo): per RFC, the payments, those the SAT holds a complement for and the
-- amounts.
CREATE PROCEDURE usp_RPT_ERPPAGOSEJECUTIVO @FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @ORIGEN NVARCHAR(20)
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT E.RFCProveedor AS RFC, MAX(E.RazonSocialProveedor) AS RazonSocial, COUNT(E.Num_Doc) AS PagosERP, '
        + N'SUM(CASE WHEN D.IdDocumentoSAT IS NULL THEN 0 ELSE 1 END) AS PagosSAT, '
        + N'SUM(CAST(E.ImportePagado AS DECIMAL(18,6))) AS ImportePagado, SUM(CAST(ISNULL(D.ImpPagadoSAT, 0) AS DECIMAL(18,6))) AS ImportePagadoSAT '
        + N'FROM [' + @Erp + N'] E '
        + N'LEFT JOIN [' + @Docto + N'] D ON D.IdDocumentoSAT = E.UUIDFactura AND D.Num_Doc > 0 '
        + N'LEFT JOIN [' + @Pago + N'] P ON P.Num_Doc = D.OperacionIdSAT AND P.Num_Doc > 0 '
        + N'LEFT JOIN gMaestraSAT M ON M.Num_Doc = P.OperacionIdSAT AND M.Num_Doc > 0 '
        + N'WHERE E.Num_Doc > 0 AND E.OrigenComprobante = @ORIGEN AND E.FechaPago BETWEEN @FHAINI AND @FHAFIN '
        + N'GROUP BY E.RFCProveedor ORDER BY E.RFCProveedor'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @ORIGEN NVARCHAR(20)', @FHAINI, @FHAFIN, @ORIGEN
END
