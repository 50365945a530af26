-- Cuadres: for each month from <FECHAINICIAL> to <FECHAFINAL> (one year) and each direction of the company <RFC>
-- (EMITIDOS: issued by it, RECIBIDOS: received), the CFDI that the SAT counts by day (<SAT_CFDI_DIARIO>) beside the
-- metadata downloaded (dbMetaDatos, <gMetadatosSAT>, <gPHPMetadatosSAT>) and the CFDI imported (gMaestraSAT).
-- CLS_dbMetadatos_DAL writes the books' tables, the dates and the RFC in place of the names in angle brackets.
SELECT CASE M.NumMes WHEN 1 THEN 'Enero' WHEN 2 THEN 'Febrero' WHEN 3 THEN 'Marzo' WHEN 4 THEN 'Abril' WHEN 5 THEN 'Mayo'
           WHEN 6 THEN 'Junio' WHEN 7 THEN 'Julio' WHEN 8 THEN 'Agosto' WHEN 9 THEN 'Septiembre' WHEN 10 THEN 'Octubre'
           WHEN 11 THEN 'Noviembre' ELSE 'Diciembre' END AS Mes, T.TIPO,
       (SELECT SUM(D.Cantidad) FROM [<SAT_CFDI_DIARIO>] D WHERE D.Num_Doc > 0 AND D.TipoComprobante = T.TipoId
           AND MONTH(D.Fecha) = M.NumMes AND CONVERT(DATE, D.Fecha) BETWEEN '<FECHAINICIAL>' AND '<FECHAFINAL>') AS CANTIDAD_METADATOS,
       (SELECT COUNT(*) FROM dbMetaDatos X WHERE (CASE T.TipoId WHEN 1 THEN X.RFCEmisor ELSE X.RfcReceptor END) = '<RFC>'
           AND MONTH(X.FechaEmision) = M.NumMes AND CONVERT(DATE, X.FechaEmision) BETWEEN '<FECHAINICIAL>' AND '<FECHAFINAL>') AS Cantidad_DetMetadatos,
       (SELECT COUNT(*) FROM [<gMetadatosSAT>] X WHERE X.Num_Doc > 0 AND (CASE T.TipoId WHEN 1 THEN X.RFCEmisor ELSE X.RfcReceptor END) = '<RFC>'
           AND MONTH(X.FechaEmision) = M.NumMes AND CONVERT(DATE, X.FechaEmision) BETWEEN '<FECHAINICIAL>' AND '<FECHAFINAL>') AS Cantidad_gMetadatosSAT,
       (SELECT COUNT(*) FROM [<gPHPMetadatosSAT>] X WHERE X.Num_Doc > 0 AND (CASE T.TipoId WHEN 1 THEN X.RFCEmisor ELSE X.RfcReceptor END) = '<RFC>'
           AND MONTH(X.FechaEmision) = M.NumMes AND CONVERT(DATE, X.FechaEmision) BETWEEN '<FECHAINICIAL>' AND '<FECHAFINAL>') AS Cantidad_gPHPMetadatosSAT,
       (SELECT COUNT(*) FROM gMaestraSAT X WHERE X.Num_Doc > 0 AND (CASE T.TipoId WHEN 1 THEN X.RFCEmisorSAT ELSE X.RFCReceptorSAT END) = '<RFC>'
           AND MONTH(X.FechaFacturacionSAT) = M.NumMes AND CONVERT(DATE, X.FechaFacturacionSAT) BETWEEN '<FECHAINICIAL>' AND '<FECHAFINAL>') AS CANTIDAD_SAT
FROM (SELECT 1 AS NumMes UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4 UNION ALL SELECT 5 UNION ALL SELECT 6
      UNION ALL SELECT 7 UNION ALL SELECT 8 UNION ALL SELECT 9 UNION ALL SELECT 10 UNION ALL SELECT 11 UNION ALL SELECT 12) M
CROSS JOIN (SELECT 1 AS TipoId, 'EMITIDOS' AS TIPO UNION ALL SELECT 2, 'RECIBIDOS') T
WHERE M.NumMes BETWEEN MONTH('<FECHAINICIAL>') AND MONTH('<FECHAFINAL>')
ORDER BY T.TipoId, M.NumMes
