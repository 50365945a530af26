-- ReporteComparativoClientes (and, with proveedores, rfcemisorsat and the suppliers' book written in by
-- CLS_Reports_BAL, ReporteComparativoSupplier): per counterpart of the catalogue eclient, the total of the CFDI
-- (header book @ComprobanteENC) in the period @pInit1..@pFin1 beside the period @pInit2..@pFin2, and the difference.
SELECT C.rfcreceptorsat AS RFC, MAX(C.ReceptorRazonSocialSAT) AS RazonSocial, 'clientes' AS Tipo,
       SUM(CASE WHEN CONVERT(DATE, C.FechaTimbradoSAT) BETWEEN @pInit1 AND @pFin1 THEN C.TotalSAT ELSE 0 END) AS TotalPeriodo1,
       SUM(CASE WHEN CONVERT(DATE, C.FechaTimbradoSAT) BETWEEN @pInit2 AND @pFin2 THEN C.TotalSAT ELSE 0 END) AS TotalPeriodo2,
       SUM(CASE WHEN CONVERT(DATE, C.FechaTimbradoSAT) BETWEEN @pInit2 AND @pFin2 THEN C.TotalSAT ELSE 0 END)
     - SUM(CASE WHEN CONVERT(DATE, C.FechaTimbradoSAT) BETWEEN @pInit1 AND @pFin1 THEN C.TotalSAT ELSE 0 END) AS Diferencia
FROM [@ComprobanteENC] C
WHERE C.Num_Doc > 0 AND C.rfcreceptorsat IN (SELECT E.RFC FROM eclient E WHERE E.Num_Doc > 0)
GROUP BY C.rfcreceptorsat
ORDER BY 4 DESC
