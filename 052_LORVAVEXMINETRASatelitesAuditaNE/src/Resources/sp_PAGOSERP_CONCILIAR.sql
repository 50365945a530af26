-- sp_PAGOSERP_CONCILIAR (procedure usp_PAGOSERP_CONCILIAR): the ERP payments to reconcile with the SAT's payment complements,
-- as CLS_PagoConciliado_DAL.Conciliar runs it: origin @TIPO, payment dates @FHAINI..@FHAFIN (all when empty), RFC @RFC (all
-- when empty; @ISRFCorNDP names a payment document number instead when it is 'NDP'), each with the SAT complement that
-- settles its invoice (ExisteSAT 0 when none) and the columns ValidarResultadosConciliacion checks.
CREATE PROCEDURE usp_PAGOSERP_CONCILIAR @FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @TIPO NVARCHAR(20), @RFC NVARCHAR(50), @ISRFCorNDP NVARCHAR(10) = ''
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
        + N', CASE WHEN D.IdDocumentoSAT IS NULL THEN 0 ELSE 1 END AS ExisteSAT, CAST(0 AS DECIMAL(18,6)) AS DiferenciaPago, '
        + N'CAST(0 AS DECIMAL(18,6)) AS DiferenciaFactura, '''' AS TipoError, 0 AS Obligatorio, 0 AS DatosCorrectos '
        + N'FROM [' + @Erp + N'] E '
        + N'LEFT JOIN [' + @Docto + N'] D ON D.IdDocumentoSAT = E.UUIDFactura AND D.Num_Doc > 0 '
        + N'LEFT JOIN [' + @Pago + N'] P ON P.Num_Doc = D.OperacionIdSAT AND P.Num_Doc > 0 '
        + N'LEFT JOIN gMaestraSAT M ON M.Num_Doc = P.OperacionIdSAT AND M.Num_Doc > 0 '
        + N'WHERE E.Num_Doc > 0 AND (@FHAINI = '''' OR E.FechaPago BETWEEN @FHAINI AND @FHAFIN) '
        + N'AND E.OrigenComprobante = @TIPO AND (@RFC = '''' OR (@ISRFCorNDP = ''NDP'' AND E.NoDocumentoPago = @RFC) '
        + N'OR (@ISRFCorNDP <> ''NDP'' AND E.RFCProveedor = @RFC)) ORDER BY E.FechaPago'
    EXEC sp_executesql @Sql, N'@FHAINI NVARCHAR(30), @FHAFIN NVARCHAR(30), @TIPO NVARCHAR(20), @RFC NVARCHAR(50), @ISRFCorNDP NVARCHAR(10)', @FHAINI, @FHAFIN, @TIPO, @RFC, @ISRFCorNDP
END
