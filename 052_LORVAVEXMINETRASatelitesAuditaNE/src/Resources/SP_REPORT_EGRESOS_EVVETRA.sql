-- SP_REPORT_EGRESOS_EVVETRA: EvveTra's expense report: the invoices received (CFDI downloaded from the SAT whose
-- origin is Proveedores, not cancelled) by @RFC (every receiver when empty) dated from @FHAINI to @FHAFN, one row per
-- transferred tax of each (the book Aud_ImpuestosTraslados, its table the catalogue's), NoImpuestos holding how many
-- the invoice carries; an invoice with none gives one row with no tax. IdConcepto is the invoice's number.
CREATE PROCEDURE SP_REPORT_EGRESOS_EVVETRA @FHAINI NVARCHAR(10), @FHAFN NVARCHAR(10), @RFC NVARCHAR(20)
AS
BEGIN
    DECLARE @Traslados NVARCHAR(128), @Sql NVARCHAR(MAX)
    CREATE TABLE #Egresos (IdConcepto NUMERIC(9, 0), UUID NVARCHAR(50), Fecha DATETIME, Serie NVARCHAR(50), Folio NVARCHAR(50),
        RFCProveedor NVARCHAR(20), Proveedor NVARCHAR(500), Subtotal FLOAT, Total FLOAT, NoImpuestos INT, Impuesto NVARCHAR(20),
        Tasa FLOAT, BaseIva FLOAT, ImporteIVA FLOAT)
    SELECT @Traslados = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'Aud_ImpuestosTraslados'
    SET @Sql = N'INSERT INTO #Egresos SELECT M.Num_Doc, M.UUIDSAT, M.FechaFacturacionSAT, M.SerieSAT, M.FolioSAT, M.RFCEmisorSAT, '
        + N'M.RazonSocialEmisorSAT, M.SubtotalSAT, M.TotalSAT, '
        + N'(SELECT COUNT(*) FROM [' + @Traslados + N'] C WHERE C.IdComprobante = M.Num_Doc AND C.Num_Doc > 0), '
        + N'ISNULL(T.impuesto, ''''), ISNULL(T.tasa, 0), ISNULL(T.Base, 0), ISNULL(T.importe, 0) '
        + N'FROM gMaestraSAT M LEFT JOIN [' + @Traslados + N'] T ON T.IdComprobante = M.Num_Doc AND T.Num_Doc > 0 '
        + N'WHERE M.Num_Doc > 0 AND M.OrigenSAT = ''Proveedores'' AND ISNULL(M.CanceladoSAT, 0) = 0 '
        + N'AND (@RFC = '''' OR M.RFCReceptorSAT = @RFC) AND CONVERT(DATE, M.FechaFacturacionSAT) BETWEEN @FHAINI AND @FHAFN'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(10), @FHAFN NVARCHAR(10), @RFC NVARCHAR(20)', @FHAINI, @FHAFN, @RFC
    SELECT * FROM #Egresos ORDER BY Fecha, IdConcepto
    DROP TABLE #Egresos
END
