-- AuditaNet_Auditoria_FenreVik: the CFDI downloaded from the SAT of origin @ORIGEN in month @MES of year @ANIO (dated by
-- the stamp when @PORFECHATIMBRADO = 1, else by the CFDI date), each beside the company's own record of it in Guardata's
-- master (by UUID) and the remarks kept on that record. CLS_Reports_BAL writes the books' tables in place of
-- @gMaestraSAT@, @gMaestra@ and @Observ_gMaestra.
SELECT S.UUIDSAT, S.SerieSAT, S.FolioSAT, S.TipoComprobanteSAT, S.RFCEmisorSAT, S.RazonSocialEmisorSAT, S.RFCReceptorSAT,
       S.RazonSocialReceptorSAT, S.FechaFacturacionSAT, S.FechaTimbradoSAT, S.SubtotalSAT, S.IvaSAT, S.TotalSAT, S.EstatusSAT,
       CASE WHEN G.Num_Doc IS NULL THEN 'NO' ELSE 'SI' END AS Encontrado, G.Total AS TotalEmpresa,
       (SELECT MAX(O.Observaciones) FROM [@Observ_gMaestra] O WHERE O.OperacionId = G.Num_Doc AND O.Num_Doc > 0) AS Observaciones
FROM [@gMaestraSAT@] S
LEFT JOIN [@gMaestra@] G ON G.UUID = S.UUIDSAT AND G.Num_Doc > 0
WHERE S.Num_Doc > 0 AND S.OrigenSAT = @ORIGEN
  AND YEAR(CASE WHEN @PORFECHATIMBRADO = 1 THEN S.FechaTimbradoSAT ELSE S.FechaFacturacionSAT END) = @ANIO
  AND MONTH(CASE WHEN @PORFECHATIMBRADO = 1 THEN S.FechaTimbradoSAT ELSE S.FechaFacturacionSAT END) = @MES
ORDER BY S.FechaFacturacionSAT
