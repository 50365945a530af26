-- AuditaNET_ResumenMensualCancelados: the cancelled CFDI downloaded from the SAT of origin @ORIGEN in month @MES of
-- year @ANIO, one row each. @INICIALES is the user's initials.
SELECT UUIDSAT, SerieSAT, FolioSAT, TipoComprobanteSAT, RFCEmisorSAT, RazonSocialEmisorSAT, RFCReceptorSAT,
       RazonSocialReceptorSAT, FechaFacturacionSAT, FechaCancelacionSAT, EstatusSAT, TotalSAT
FROM gMaestraSAT
WHERE Num_Doc > 0 AND CanceladoSAT = 1 AND YEAR(FechaFacturacionSAT) = @ANIO AND MONTH(FechaFacturacionSAT) = @MES
  AND OrigenSAT = @ORIGEN
ORDER BY FechaFacturacionSAT
