-- SP_REPORT_EGRESOS_EVVETRA: EvveTra's expense report: the invoices received (CFDI downloaded from the SAT whose
-- origin is Proveedores, not cancelled) by @RFC (every receiver when empty) dated from @FHAINI to @FHAFN, one row per
-- transferred tax of each (the book Aud_ImpuestosTraslados, its table the catalogue's), NoImpuestos holding how many
-- the invoice carries; an invoice with none gives one row with no tax. IdConcepto is the invoice's number.
CREATE PROCEDURE SP_REPORT_EGRESOS_EVVETRA @FHAINI NVARCHAR(10), @FHAFN NVARCHAR(10), @RFC NVARCHAR(20)
AS
BEGIN
    DECLARE @Traslados NVARCHAR(128), @Sql NVARCHAR(MAX)
    SELECT @Traslados = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'Aud_ImpuestosTraslados'
    SET @Sql = N'SELECT CAST(M.Num_Doc AS NUMERIC(9, 0)) AS IdConcepto, M.UUIDSAT AS UUID, M.FechaFacturacionSAT AS Fecha, '
        + N'M.SerieSAT AS Serie, M.FolioSAT AS Folio, M.RFCEmisorSAT AS RFCProveedor, M.RazonSocialEmisorSAT AS Proveedor, '
        + N'M.SubtotalSAT AS Subtotal, M.TotalSAT AS Total, '
        + N'(SELECT COUNT(*) FROM [' + @Traslados + N'] C WHERE C.IdComprobante = M.Num_Doc AND C.Num_Doc > 0) AS NoImpuestos, '
        + N'ISNULL(T.impuesto, '''') AS Impuesto, ISNULL(T.tasa, 0) AS Tasa, ISNULL(T.Base, 0) AS BaseIva, ISNULL(T.importe, 0) AS ImporteIVA '
        + N'FROM gMaestraSAT M LEFT JOIN [' + @Traslados + N'] T ON T.IdComprobante = M.Num_Doc AND T.Num_Doc > 0 '
        + N'WHERE M.Num_Doc > 0 AND M.OrigenSAT = ''Proveedores'' AND ISNULL(M.CanceladoSAT, 0) = 0 '
        + N'AND (@RFC = '''' OR M.RFCReceptorSAT = @RFC) AND CONVERT(DATE, M.FechaFacturacionSAT) BETWEEN @FHAINI AND @FHAFN '
        + N'ORDER BY M.FechaFacturacionSAT, M.Num_Doc'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(10), @FHAFN NVARCHAR(10), @RFC NVARCHAR(20)', @FHAINI, @FHAFN, @RFC
END
