-- AuditaNet_Auditoria: the CFDI downloaded from the SAT of origin @ORIGEN in month @MES of year @ANIO (dated by the
-- stamp when @PORFECHATIMBRADO = 1, else by the CFDI date), each beside the company's own record of it in Guardata's
-- master (gMaestra, by UUID): Encontrado tells whether the company holds it.
SELECT S.UUIDSAT, S.SerieSAT, S.FolioSAT, S.TipoComprobanteSAT, S.RFCEmisorSAT, S.RazonSocialEmisorSAT, S.RFCReceptorSAT,
       S.RazonSocialReceptorSAT, S.FechaFacturacionSAT, S.FechaTimbradoSAT, S.SubtotalSAT, S.IvaSAT, S.TotalSAT, S.EstatusSAT,
       CASE WHEN G.Num_Doc IS NULL THEN 'NO' ELSE 'SI' END AS Encontrado, G.Total AS TotalEmpresa
FROM gMaestraSAT S
LEFT JOIN gMaestra G ON G.UUID = S.UUIDSAT AND G.Num_Doc > 0
WHERE S.Num_Doc > 0 AND S.OrigenSAT = @ORIGEN
  AND YEAR(CASE WHEN @PORFECHATIMBRADO = 1 THEN S.FechaTimbradoSAT ELSE S.FechaFacturacionSAT END) = @ANIO
  AND MONTH(CASE WHEN @PORFECHATIMBRADO = 1 THEN S.FechaTimbradoSAT ELSE S.FechaFacturacionSAT END) = @MES
ORDER BY S.FechaFacturacionSAT
