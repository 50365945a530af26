-- sp_AuditaNet_ComplementosPagoSAT: the procedure usp_RPT_AuditaNet_ComplementosPagoSAT, which the installer
-- (re)writes and CLS_gMaestraSAT_DAL.ObtenerComplementosPagoSAT runs: @TIPO 'PAGOS' gives the payments (the book
-- ComplementosPagosPagoSAT) of the payment CFDI downloaded from the SAT (gMaestraSAT) of origin @ORIGEN (every one when
-- empty) dated from @FECHAINICIO to @FECHAFIN (by stamping when @TIPOFECHA is TIMBRADO, else by invoice date), of the
-- UUIDs and issuer or receiver RFCs in @UUID and @RFCS (comma-separated, all when empty), each with the payment CFDI's
-- UUIDSAT; 'FACTURAS' gives the documents each payment settles (ComplementosPagosDoctoRelacionadoSAT) with the
-- payment CFDI's UUID as "UUID COMPLEMENTO". The books' tables are the catalogue's.
CREATE PROCEDURE usp_RPT_AuditaNet_ComplementosPagoSAT @FECHAINICIO DATETIME, @FECHAFIN DATETIME, @ORIGEN NVARCHAR(100), @TIPOFECHA NVARCHAR(20),
    @TIPO NVARCHAR(20), @UUID NVARCHAR(MAX), @RFCS NVARCHAR(MAX)
AS
BEGIN
    DECLARE @Pago NVARCHAR(128), @Docto NVARCHAR(128), @Fecha NVARCHAR(30), @Sql NVARCHAR(MAX)
    SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
    SELECT @Docto = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosDoctoRelacionadoSAT'
    SET @Fecha = CASE WHEN @TIPOFECHA = 'TIMBRADO' THEN N'M.FechaTimbradoSAT' ELSE N'M.FechaFacturacionSAT' END
    IF @TIPO = 'FACTURAS'
        SET @Sql = N'SELECT M.UUIDSAT AS [UUID COMPLEMENTO], D.* FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
            + N'INNER JOIN [' + @Docto + N'] D ON D.OperacionIdSAT = P.Num_Doc AND D.Num_Doc > 0 '
    ELSE
        SET @Sql = N'SELECT M.UUIDSAT, M.RFCEmisorSAT, M.RazonSocialEmisorSAT, M.RFCReceptorSAT, M.RazonSocialReceptorSAT, P.* '
            + N'FROM gMaestraSAT M INNER JOIN [' + @Pago + N'] P ON P.OperacionIdSAT = M.Num_Doc AND P.Num_Doc > 0 '
    SET @Sql = @Sql + N'WHERE M.Num_Doc > 0 AND ' + @Fecha + N' >= @FECHAINICIO AND ' + @Fecha + N' < DATEADD(day, 1, @FECHAFIN) '
        + N'AND (@ORIGEN = '''' OR M.OrigenSAT = @ORIGEN) '
        + N'AND (@UUID = '''' OR CHARINDEX(M.UUIDSAT, @UUID) > 0) '
        + N'AND (@RFCS = '''' OR CHARINDEX(M.RFCEmisorSAT, @RFCS) > 0 OR CHARINDEX(M.RFCReceptorSAT, @RFCS) > 0)'
    EXEC sp_executesql @Sql, N'@FECHAINICIO DATETIME, @FECHAFIN DATETIME, @ORIGEN NVARCHAR(100), @UUID NVARCHAR(MAX), @RFCS NVARCHAR(MAX)',
        @FECHAINICIO, @FECHAFIN, @ORIGEN, @UUID, @RFCS
END
