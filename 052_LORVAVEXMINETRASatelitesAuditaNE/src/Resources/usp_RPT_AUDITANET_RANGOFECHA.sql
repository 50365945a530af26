-- usp_RPT_AUDITANET_RANGOFECHA: the CFDI downloaded from the SAT (gMaestraSAT) stamped from the day Fini to the day
-- Ffin (whole days), of the origins listed in tiporig, the ones the SAT reports as Cancelled only when the flag
-- written in its place below is 1, by stamping date. CLS_gMaestraSAT_DAL.GetRangofechas writes the two dates, the
-- flag (0 or 1) and the origins (quoted inside the statement's text) in place of these words.
DECLARE @Sql NVARCHAR(MAX)
SET @Sql = N'SELECT * FROM gMaestraSAT WHERE Num_Doc > 0 AND FechaTimbradoSAT >= CONVERT(DATE, ''Fini'') '
    + N'AND FechaTimbradoSAT < DATEADD(day, 1, CONVERT(DATE, ''Ffin'')) AND OrigenSAT IN (tiporig)'
IF cancel = 0 SET @Sql = @Sql + N' AND ISNULL(CanceladoSAT, 0) = 0'
SET @Sql = @Sql + N' ORDER BY FechaTimbradoSAT'
EXEC (@Sql)
