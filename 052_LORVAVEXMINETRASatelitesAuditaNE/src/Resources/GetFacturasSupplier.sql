-- Facturas del proveedor: the CFDI (header book @COMPROBANTEENC) the supplier @RFC issued.
SELECT UUIDSAT, SerieSAT, FolioSAT, FechaTimbradoSAT, EmisorRazonSocialSAT, SubtotalSAT, IvaSAT, TotalSAT
FROM [@COMPROBANTEENC]
WHERE Num_Doc > 0 AND EmisorRFCSAT = @RFC
ORDER BY FechaTimbradoSAT DESC
