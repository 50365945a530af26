-- SP_RPT_PAGOSRECIBIDOSEXCEL_AUDITANET: for the Excel export, the payments the company received from its suppliers
-- (payment complements downloaded from the SAT whose origin is Proveedores) dated in month @MES of year @AN_ACT:
-- each document paid beside the supplier's invoice as the SAT holds it (empty when that invoice is not downloaded).
-- The tables of the payments' books are the catalogue's (dbMAESTRA). CLS_RecepcionPagosDAO writes the digits of the
-- year and the month in place of @AN_ACT and @MES.
DECLARE @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Sql NVARCHAR(MAX)
SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
SET @Sql = N'SELECT M.RFCEmisorSAT AS RFCProveedor, M.RazonSocialEmisorSAT AS Proveedor, M.UUIDSAT AS UUIDPago, '
    + N'P.FechaPagoSAT AS FechaPago, P.FormaDePagoPSAT AS FormaDePago, P.MonedaPSAT AS Moneda, P.MontoSAT AS Monto, '
    + N'D.IdDocumentoSAT AS UUIDFactura, D.NumParcialidadSAT AS Parcialidad, D.ImpPagadoSAT AS ImportePagado, '
    + N'D.ImpSaldoInsolutoSAT AS SaldoInsoluto, F.FechaFacturacionSAT AS FechaFactura, F.TotalSAT AS TotalFactura, F.MetodoDePagoSAT AS MetodoDePago '
    + N'FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
    + N'INNER JOIN [' + @Docto + N'] D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0 '
    + N'LEFT JOIN gMaestraSAT F ON F.UUIDSAT = D.IdDocumentoSAT AND F.Num_Doc > 0 '
    + N'WHERE M.Num_Doc > 0 AND M.OrigenSAT = ''Proveedores'' AND YEAR(P.FechaPagoSAT) = @AN_ACT AND MONTH(P.FechaPagoSAT) = @MES '
    + N'ORDER BY M.RFCEmisorSAT, P.FechaPagoSAT'
EXEC sp_executesql @Sql
