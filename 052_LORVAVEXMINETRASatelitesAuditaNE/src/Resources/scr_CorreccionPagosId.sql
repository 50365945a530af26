-- scr_CorreccionPagosId: ties each payment of the payment CFDI downloaded from the SAT (the book
-- ComplementosPagosPagoSAT) stored from @FHA_ALTA_INIPARAM to @FHA_ALTA_FINPARAM (MM/dd/yyyy) to the master record
-- (OperacionIdSAT) of its voucher (ComprobanteIdSAT, a record of gComprobanteSATENC, whose IdgMaestraSAT it takes)
-- where it holds another, and returns how many it mended. The books' tables are the catalogue's. CLS_gMaestraSAT_DAL
-- runs it, and CLS_Reports_BAL stores it as the SQL of the report that runs it with the same parameters.
DECLARE @Pago NVARCHAR(128), @Enc NVARCHAR(128), @Sql NVARCHAR(MAX)
SELECT @Pago = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'ComplementosPagosPagoSAT'
SELECT @Enc = M.TAB_ENC FROM dbMAESTRA M INNER JOIN dbCONF_BLOQ B ON B.CVE_BLOQ = M.CVE_BLOQ WHERE B.DES_BLOQ = 'gComprobanteSATENC'
SET @Sql = N'UPDATE [' + @Pago + N'] SET OperacionIdSAT = (SELECT C.IdgMaestraSAT FROM [' + @Enc + N'] C WHERE C.Num_Doc = [' + @Pago + N'].ComprobanteIdSAT) '
    + N'WHERE Num_Doc > 0 AND FHA_ALTA >= CONVERT(DATETIME, @Ini, 101) AND FHA_ALTA < DATEADD(day, 1, CONVERT(DATETIME, @Fin, 101)) '
    + N'AND EXISTS (SELECT 1 FROM [' + @Enc + N'] C WHERE C.Num_Doc = [' + @Pago + N'].ComprobanteIdSAT AND C.Num_Doc > 0 '
    + N'AND C.IdgMaestraSAT <> ISNULL([' + @Pago + N'].OperacionIdSAT, 0)); SELECT @@ROWCOUNT AS Corregidos'
EXEC sp_executesql @Sql, N'@Ini NVARCHAR(10), @Fin NVARCHAR(10)', @FHA_ALTA_INIPARAM, @FHA_ALTA_FINPARAM
