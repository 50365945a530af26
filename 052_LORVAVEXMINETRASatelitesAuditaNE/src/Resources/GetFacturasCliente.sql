-- Facturas del cliente: the CFDI (header book @COMPROBANTEENC) issued to the client @RFC.
SELECT UUIDSAT, SerieSAT, FolioSAT, FechaTimbradoSAT, ReceptorRazonSocialSAT, SubtotalSAT, IvaSAT, TotalSAT
FROM [@COMPROBANTEENC]
WHERE Num_Doc > 0 AND ReceptorRFCSAT = @RFC
ORDER BY FechaTimbradoSAT DESC
