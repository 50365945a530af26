-- usp_RPT_AUDITANET_AUDITORIA_NEW_opt (AuditaNET's xANR110014New runs this script in one batch when the procedure is
-- missing, writing Guardata's master table in place of @gMaestra@, after it has created the table type
-- dbo.TablaConValores): the audit of month @MES of year @ANIO (dated by the stamp when @PORFECHATIMBRADO = 1, else by
-- the CFDI date) for the origins listed in @Porigen (one Origen a row: the user's origins). Each CFDI downloaded from
-- the SAT (the book gMaestraSAT, its header table named as CLS_MAESTRA names it) stands beside the company's record of
-- it in Guardata's master (by UUID), then come the company's CFDI that the SAT did not give; EstatusSAT and
-- EstatusEmpresa are each side's status, null on the side that lacks the CFDI. IdgMaestra is the record in the SAT
-- master where the SAT has the CFDI, else in the company's; RFC and RazonSocial are the other party's (the receiver's
-- for the clients' CFDI, else the issuer's). The procedure is made through EXEC, as it must open its own batch.
DECLARE @gMaestraSAT NVARCHAR(128) = N'gMaestraSAT';
SELECT @gMaestraSAT = ISNULL(NULLIF(HeaderTableName, N''), N'T_' + CAST(Id AS NVARCHAR(20))) FROM CONF_BLOQ WHERE Name = N'gMaestraSAT';
EXEC(N'CREATE PROCEDURE usp_RPT_AUDITANET_AUDITORIA_NEW_opt @ANIO INT, @MES INT, @PORFECHATIMBRADO INT, @Porigen dbo.TablaConValores READONLY
AS
SELECT S.Num_Doc AS IdgMaestra, S.UUIDSAT AS UUID, S.OrigenSAT AS Origen, S.TipoComprobanteSAT AS TipoComprobante,
       S.SerieSAT AS Serie, S.FolioSAT AS Folio, S.FechaFacturacionSAT AS FechaFacturacion, S.FechaTimbradoSAT AS FechaTimbrado,
       CASE WHEN S.OrigenSAT = ''Clientes'' THEN S.RFCReceptorSAT ELSE S.RFCEmisorSAT END AS RFC,
       CASE WHEN S.OrigenSAT = ''Clientes'' THEN S.RazonSocialReceptorSAT ELSE S.RazonSocialEmisorSAT END AS RazonSocial,
       S.TotalSAT AS Total, S.EstatusSAT AS EstatusSAT, G.EstatusSAT AS EstatusEmpresa
FROM [' + @gMaestraSAT + N'] S
LEFT JOIN [@gMaestra@] G ON G.UUID = S.UUIDSAT AND G.Num_Doc > 0
WHERE S.Num_Doc > 0 AND S.OrigenSAT IN (SELECT Origen FROM @Porigen)
  AND YEAR(CASE WHEN @PORFECHATIMBRADO = 1 THEN S.FechaTimbradoSAT ELSE S.FechaFacturacionSAT END) = @ANIO
  AND MONTH(CASE WHEN @PORFECHATIMBRADO = 1 THEN S.FechaTimbradoSAT ELSE S.FechaFacturacionSAT END) = @MES
UNION ALL
SELECT G.Num_Doc, G.UUID, G.Origen, G.TipoComprobante, G.Serie, G.Folio, G.FechaFacturacion, G.FechaTimbrado,
       CASE WHEN G.Origen = ''Clientes'' THEN G.RFCReceptor ELSE G.RFCEmisor END,
       CASE WHEN G.Origen = ''Clientes'' THEN G.RazonSocialReceptor ELSE G.RazonSocialEmisor END,
       G.Total, NULL, G.EstatusSAT
FROM [@gMaestra@] G
WHERE G.Num_Doc > 0 AND G.Origen IN (SELECT Origen FROM @Porigen)
  AND YEAR(CASE WHEN @PORFECHATIMBRADO = 1 THEN G.FechaTimbrado ELSE G.FechaFacturacion END) = @ANIO
  AND MONTH(CASE WHEN @PORFECHATIMBRADO = 1 THEN G.FechaTimbrado ELSE G.FechaFacturacion END) = @MES
  AND NOT EXISTS (SELECT 1 FROM [' + @gMaestraSAT + N'] S WHERE S.UUIDSAT = G.UUID AND S.Num_Doc > 0)
ORDER BY FechaFacturacion');
