-- sp_AuditaNet_ComprobantesSAT: the procedure usp_RPT_AuditaNet_ComprobantesSAT, which the installer (re)writes and
-- CLS_gMaestraSAT_DAL.ObtenerComprobantesSAT runs twice: @TIPOCOMPROBANTE 'ENCABEZADO' gives the CFDI downloaded
-- from the SAT (gMaestraSAT) of origin @ORIGEN (every one when empty) dated from @FHINICIO to @FHFIN (by stamping
-- when @TIPOFECHA is TIMBRADO, else by invoice date), of the UUIDs and issuer or receiver RFCs listed in @UUIDS and
-- @RFCS (comma-separated, all when empty); 'CONCEPTOS' gives their lines (the book gComprobanteSATENC's detail, its
-- tables the catalogue's). Both carry UUIDSAT, which ties the lines to their voucher.
CREATE PROCEDURE usp_RPT_AuditaNet_ComprobantesSAT @FHINICIO DATETIME, @FHFIN DATETIME, @ORIGEN NVARCHAR(100), @TIPOFECHA NVARCHAR(20),
    @TIPOCOMPROBANTE NVARCHAR(20), @UUIDS NVARCHAR(MAX), @RFCS NVARCHAR(MAX)
AS
BEGIN
    DECLARE @Enc NVARCHAR(128), @Det NVARCHAR(128), @Fecha NVARCHAR(30), @Sql NVARCHAR(MAX)
    SELECT @Enc = M.TAB_ENC, @Det = M.TAB_DET FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gComprobanteSATENC'
    SET @Fecha = CASE WHEN @TIPOFECHA = 'TIMBRADO' THEN N'M.FechaTimbradoSAT' ELSE N'M.FechaFacturacionSAT' END
    IF @TIPOCOMPROBANTE = 'CONCEPTOS'
        SET @Sql = N'SELECT M.UUIDSAT, D.* FROM gMaestraSAT M INNER JOIN [' + @Enc + N'] C ON C.IdgMaestraSAT = M.Num_Doc AND C.Num_Doc > 0 '
            + N'INNER JOIN [' + @Det + N'] D ON D.Num_Doc = C.Num_Doc '
    ELSE
        SET @Sql = N'SELECT M.UUIDSAT, M.SerieSAT, M.FolioSAT, M.FechaFacturacionSAT, M.FechaTimbradoSAT, M.OrigenSAT, M.TipoComprobanteSAT, '
            + N'M.RFCEmisorSAT, M.RazonSocialEmisorSAT, M.RFCReceptorSAT, M.RazonSocialReceptorSAT, M.SubtotalSAT, M.IvaSAT, M.TotalSAT, '
            + N'M.CanceladoSAT FROM gMaestraSAT M '
    SET @Sql = @Sql + N'WHERE M.Num_Doc > 0 AND ' + @Fecha + N' >= @FHINICIO AND ' + @Fecha + N' < DATEADD(day, 1, @FHFIN) '
        + N'AND (@ORIGEN = '''' OR M.OrigenSAT = @ORIGEN) '
        + N'AND (@UUIDS = '''' OR CHARINDEX(M.UUIDSAT, @UUIDS) > 0) '
        + N'AND (@RFCS = '''' OR CHARINDEX(M.RFCEmisorSAT, @RFCS) > 0 OR CHARINDEX(M.RFCReceptorSAT, @RFCS) > 0)'
    EXEC sp_executesql @Sql, N'@FHINICIO DATETIME, @FHFIN DATETIME, @ORIGEN NVARCHAR(100), @UUIDS NVARCHAR(MAX), @RFCS NVARCHAR(MAX)',
        @FHINICIO, @FHFIN, @ORIGEN, @UUIDS, @RFCS
END
