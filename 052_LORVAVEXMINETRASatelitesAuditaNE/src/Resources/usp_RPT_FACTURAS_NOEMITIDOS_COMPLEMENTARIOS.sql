-- usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS: the SAT's invoices paid in parts (method PPD) of origin @ORIGEN dated
-- between @FHAINI and @FHAFIN (all when empty) that no payment complement settles yet (the ERP payments installer writes it with the others).
CREATE PROCEDURE usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS @FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @ORIGEN NVARCHAR(20)
AS
BEGIN
    DECLARE @Erp NVARCHAR(128), @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Erp = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'PagosERP'
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Sql = N'SELECT M.UUIDSAT AS UUID, M.SerieSAT AS Serie, M.FolioSAT AS Folio, M.RFCEmisorSAT AS RFCEmisor, '
        + N'M.RFCReceptorSAT AS RFCReceptor, M.FechaFacturacionSAT AS FechaFacturacion, M.TotalSAT AS Total '
        + N'FROM gMaestraSAT M WHERE M.Num_Doc > 0 AND M.MetodoDePagoSAT = ''PPD'' AND M.OrigenSAT = @ORIGEN '
        + N'AND (@FHAINI = '''' OR M.FechaFacturacionSAT BETWEEN @FHAINI AND @FHAFIN) '
        + N'AND NOT EXISTS (SELECT 1 FROM [' + @Docto + N'] D WHERE D.IdDocumentoSAT = M.UUIDSAT AND D.Num_Doc > 0) '
        + N'ORDER BY M.FechaFacturacionSAT'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @ORIGEN NVARCHAR(20)', @FHAINI, @FHAFIN, @ORIGEN
END
