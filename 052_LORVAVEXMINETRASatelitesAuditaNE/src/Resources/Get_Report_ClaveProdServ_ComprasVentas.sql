-- RPT_VENTAS_COMPRAS_CLAVEPRODSERV: the lines of the CFDI (header DBENC71, lines DBDET71) of origin @ORIGEN dated from
-- @FECHA_INICIAL to @FECHA_FINAL with their counterpart's state (suppliers' catalogue DBENC91): key, description (the
-- SAT catalogue's when @USAR_DESC_SAT = 1), RFC and name, amount. The 80/20 reports run this procedure.
SELECT D.ClaveProdServSAT AS ClaveProdServ, CASE WHEN @USAR_DESC_SAT = 1 THEN D.ClaveSAT ELSE D.DescripcionSAT END AS Descripcion,
       CASE WHEN @ORIGEN = 'Clientes' THEN C.ReceptorRFCSAT ELSE C.EmisorRFCSAT END AS RFC,
       CASE WHEN @ORIGEN = 'Clientes' THEN C.ReceptorRazonSocialSAT ELSE C.EmisorRazonSocialSAT END AS RazonSocial,
       ISNULL((SELECT MAX(S.Estado) FROM DBENC91 S WHERE S.RFC = C.EmisorRFCSAT AND S.Num_Doc > 0), C.ReceptorEstadoSAT) AS EntidadFederativa,
       D.ImporteSAT AS Importe
FROM DBENC71 C
INNER JOIN DBDET71 D ON D.ComprobanteIdSAT = C.Num_Doc AND D.Num_Doc > 0
WHERE C.Num_Doc > 0 AND CONVERT(DATE, C.FechaTimbradoSAT) BETWEEN @FECHA_INICIAL AND @FECHA_FINAL
