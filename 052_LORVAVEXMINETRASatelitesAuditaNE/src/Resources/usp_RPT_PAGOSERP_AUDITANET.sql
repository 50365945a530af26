-- usp_RPT_PAGOSERP_AUDITANET: the ERP payments paid between @FHAINI and @FHAFIN compared with the SAT's
-- payment complements (CLS_PagosERP_DAL.CargarReportePagos): each ERP payment with the complement that settles its invoice.
CREATE PROCEDURE usp_RPT_PAGOSERP_AUDITANET @FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30)
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT ' + N'E.*, E.RFCProveedor AS RFC, E.RFCEmisor AS RFCEmpresa, CASE WHEN D.IdDocumentoSAT IS NULL THEN 0 ELSE 1 END AS exist, '
        + N'M.UUIDSAT AS UUIDPagoSAT, M.RFCEmisorSAT, M.RFCReceptorSAT, M.FechaTimbradoSAT, P.FechaPagoSAT, M.FechaFacturacionSAT, '
        + N'D.IdDocumentoSAT AS UUIDFacturaSAT, D.ImpPagadoSAT AS ImportePagadoSAT, D.ImpSaldoAntSAT AS ImporteFacturaSAT, '
        + N'D.MonedaDRSAT, D.TipoCambioDRSAT, P.MonedaPSAT AS MonedaSAT, P.TipoCambioPSAT AS TipoCambioSAT, '
        + N'CAST(0 AS DECIMAL(18,6)) AS Dif_Pago, CAST(0 AS DECIMAL(18,6)) AS Dif_Factura '
        + N'FROM [' + @Erp + N'] E '
        + N'LEFT JOIN [' + @Docto + N'] D ON D.IdDocumentoSAT = E.UUIDFactura AND D.Num_Doc > 0 '
        + N'LEFT JOIN [' + @Pago + N'] P ON P.Num_Doc = D.OperacionIdSAT AND P.Num_Doc > 0 '
        + N'LEFT JOIN gMaestraSAT M ON M.Num_Doc = P.OperacionIdSAT AND M.Num_Doc > 0 '
        + N'WHERE E.Num_Doc > 0 AND (@FHAINI = '''' OR E.FechaPago BETWEEN @FHAINI AND @FHAFIN) ' + N'ORDER BY E.FechaPago'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30)', @FHAINI, @FHAFIN
END
