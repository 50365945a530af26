-- BusquedaAvanzadaComprobantesImportadosSAT: the CFDI imported from the SAT (gMaestraSAT) of origin @Origen (empty: any) whose field @BusquedaPor (UUID, RFC or Folio) holds one of the comma-separated @Valores, dated
-- from @FINI to @FFINAL when @ChkRangoFecha = 1, by the CFDI date (@CampoFecha 'FechaFacturacion') or the stamp. @USR is
-- the user who searches.
SELECT Num_Doc, UUIDSAT, SerieSAT, FolioSAT, TipoComprobanteSAT, RFCEmisorSAT, RazonSocialEmisorSAT, RFCReceptorSAT, RazonSocialReceptorSAT,
       FechaFacturacionSAT, FechaTimbradoSAT, TotalSAT, EstatusSAT, OrigenSAT
FROM gMaestraSAT
WHERE Num_Doc > 0 AND (ISNULL(@Origen, '') = '' OR OrigenSAT = @Origen)
  AND (@ChkRangoFecha <> 1 OR CONVERT(DATE, CASE WHEN @CampoFecha = 'FechaFacturacion' THEN FechaFacturacionSAT ELSE FechaTimbradoSAT END) BETWEEN @FINI AND @FFINAL)
  AND ',' + REPLACE(@Valores, ' ', '') + ',' LIKE '%,' + CASE @BusquedaPor WHEN 'RFC' THEN (CASE WHEN OrigenSAT = 'Clientes' THEN RFCReceptorSAT ELSE RFCEmisorSAT END) WHEN 'Folio' THEN FolioSAT ELSE UUIDSAT END + ',%'
ORDER BY FechaFacturacionSAT
