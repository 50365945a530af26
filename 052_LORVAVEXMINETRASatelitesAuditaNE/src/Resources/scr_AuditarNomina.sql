-- AuditaNet_AuditoriaNomina: the payroll CFDI downloaded from the SAT dated from @FINI to @FFIN, each with its receipt's
-- employee and totals. CLS_Reports_BAL writes the books' tables in place of @gComprobanteSATENC@ and @gRecibosSAT@.
SELECT C.UUIDSAT, C.SerieSAT, C.FolioSAT, C.FechaTimbradoSAT, C.EmisorRFCSAT, C.ReceptorRFCSAT, C.ReceptorRazonSocialSAT,
       R.NumEmpleadoSAT, R.CURPSAT, R.FechaPagoSAT, R.FechaInicialPagoSAT, R.FechaFinalPagoSAT, R.NumDiasPagadosSAT,
       C.SubtotalSAT, C.DescuentoSAT, C.TotalSAT
FROM [@gComprobanteSATENC@] C
INNER JOIN [@gRecibosSAT@] R ON R.ComprobanteIdSAT = C.Num_Doc AND R.Num_Doc > 0
WHERE C.Num_Doc > 0 AND CONVERT(DATE, C.FechaTimbradoSAT) BETWEEN @FINI AND @FFIN
GROUP BY C.UUIDSAT, C.SerieSAT, C.FolioSAT, C.FechaTimbradoSAT, C.EmisorRFCSAT, C.ReceptorRFCSAT, C.ReceptorRazonSocialSAT,
       R.NumEmpleadoSAT, R.CURPSAT, R.FechaPagoSAT, R.FechaInicialPagoSAT, R.FechaFinalPagoSAT, R.NumDiasPagadosSAT,
       C.SubtotalSAT, C.DescuentoSAT, C.TotalSAT
ORDER BY C.FechaTimbradoSAT
